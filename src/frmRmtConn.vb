Option Explicit On
Imports System.ServiceProcess                       ' サービス制御関連
Imports System.Management                           ' システム管理関連

''' <summary>
''' Runs a user through a VPN-backed remote desktop session. It checks that the program runs from a
''' removable drive, loads an encoded connection profile, registers an L2TP VPN entry through
''' PowerShell, dials it with rasdial and starts mstsc full screen. cmdConnect_Click drives the
''' whole sequence, and the VPN helpers share the profile in pinfVPNRec, the typed credentials in
''' the text boxes and the fixed entry name mVPN_NAME. AddLog opens a per-user log file on first
''' use, and CopyLog later moves the log files to a network share. Teardown (disconnect, remove the
''' entry, delete stored credentials) runs after each session and again in the Closing handler once
''' a session has completed.
''' </summary>
Public Class frmRmtConn

    '-----------------------------------------------------------------------------------------
    '機能：USBメモリー情報
    '-----------------------------------------------------------------------------------------
    Public Structure minfUSB
        ''' <summary>
        ''' Filled by ChkUSB from the WMI Win32_DiskDrive properties Caption, SerialNumber, Model
        ''' and DeviceID, one record per USB disk found.
        ''' </summary>
        Public strCaption As String
        Public strSerial As String
        Public strModel As String
        Public strDeviceId As String
        Public strPartitionDeviceID As String
        Public strDriveName As String
        Public bolMatch As Boolean
    End Structure


    '-----------------------------------------------------------------------------------------
    '機能：VPN接続情報
    '-----------------------------------------------------------------------------------------
    Public Structure pinfVPN
        ''' <summary>
        ''' Filled by pGetSaveVPNProfile from profile keys that do not follow field order: KEY_1
        ''' server, KEY_2 pre-shared key, KEY_3 domain, KEY_4 user share, KEY_5 log share, KEY_6 IP
        ''' address.
        ''' </summary>
        Public VPN_SERVER As String
        Public VPN_KEY As String
        Public DOMAIN As String
        Public IP_ADDRESS As String
        Public SHARE_USER As String
        Public SHARE_LOG As String
    End Structure

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/11/01
    ' 機能   ： VPN接続の名前
    '-----------------------------------------------------------------------------------------
    Private Const mVPN_NAME As String = "zVPNCon"


    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/08/24
    ' 機能   ： イベントの制御
    '-----------------------------------------------------------------------------------------
    Private mbolEvents As Boolean = False
    ''' <summary>
    ''' Set at the start of the first Shown event so the startup checks run once.
    ''' </summary>
    Private mbolShown As Boolean = False
    ''' <summary>
    ''' True only when the command-line keyword and the Windows user name both match in
    ''' frmRmtConn_Shown; it skips the drive and profile checks, skips log copying and credential
    ''' deletion, and makes the VPN helpers log their commands.
    ''' </summary>
    Private mbolAdmin As Boolean = False
    ''' <summary>
    ''' Set only after a session has gone through teardown and settings save; the Closing handler
    ''' repeats teardown only when it is True.
    ''' </summary>
    Private mbolConnecting As Boolean = False

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/09/08
    ' 機能   ： ログファイルの出力関連
    '-----------------------------------------------------------------------------------------
    Private mSwLog As System.IO.StreamWriter = Nothing
    ''' <summary>
    ''' True while mSwLog holds an open file; every place that closes the writer resets it, so the
    ''' next AddLog file write opens a new, newly timestamped file.
    ''' </summary>
    Private mbolLogPut As Boolean = False
    ''' <summary>
    ''' Set when opening or writing the log fails; AddLog then stops touching the file until a close
    ''' resets it.
    ''' </summary>
    Private mbolLogErr As Boolean = False
    ''' <summary>
    ''' Recursion counter for GetShare, reset by ShareConnect and ShareDisConnect before each
    ''' lookup.
    ''' </summary>
    Private mintCount As Integer = 0
    ''' <summary>
    ''' The key includes the colon because the readers split each line at the first colon and keep
    ''' the colon in the key.
    ''' </summary>
    Private Const mKEY_DATE As String = "Date:"

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/09/06
    ' 機能   ： USBメモリー情報
    '-----------------------------------------------------------------------------------------
    Private minfUSBRec() As minfUSB = Nothing
    ''' <summary>
    ''' Index of the last filled minfUSBRec entry; -1 means empty, so the first record lands at
    ''' index 0.
    ''' </summary>
    Private mintinfUSBRec As Integer = -1

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/09/08
    ' 機能   ： ユーザー名をもとに構成されるファイル名
    '-----------------------------------------------------------------------------------------
    Private mFileNmLog As String = ""

    ''' <summary>
    ''' Shared profile values read by the VPN, share and credential helpers; cleared and reloaded on
    ''' every connect attempt.
    ''' </summary>
    Public pinfVPNRec As pinfVPN = Nothing

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/11/01
    ' 機能   ： 設定ファイル
    '-----------------------------------------------------------------------------------------
    Public Const pFILE_PROFILE As String = "RemoteConnect.prf"


    ''' <summary>
    ''' Disables the inputs first. Teardown follows only when a session has completed; otherwise the
    ''' form closes without touching the VPN.
    ''' </summary>
    Private Sub frmRmtConn_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        EnableControl(False)
        If mbolConnecting = False Then
            Exit Sub
        End If

        pShowMessageLabel(Me, lblMessage, True, "終了処理中です (1/3)...", 3)
        ' Errors are not shown here (False) because the session's own teardown may already have
        ' removed the connection.
        pRetVal = VPN_DisConnect(False)

        pShowMessageLabel(Me, lblMessage, True, "終了処理中です (2/3)...", 3)
        Call VPN_Remove(False)

        pShowMessageLabel(Me, lblMessage, True, "終了処理中です (3/3)...", 3)
        ' Admin mode keeps stored credentials, matching the connect path.
        If mbolAdmin = False Then Call ExecuteCmdkey()

        ' Lets the last status label paint before the form goes away.
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub frmRmtConn_Load(sender As Object, e As System.EventArgs) Handles Me.Load


        ' Restores the shared form settings, then this form's own ini values (user ID, decoded
        ' password and IP, lock state, previous time).
        pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False, False)
        Call GetSaveFormSetting(eGetSave.eGet)

        ' The version is appended to the designer caption.
        Me.Text = Me.Text + " ver : " & pGetAppVersion(False)
        Me.lblMessageStatus.Text = ""
        lblMessage.Visible = False
        ' Stays hidden until VPN_Connect reads a first-use date from the share.
        txtFirstYMD.Visible = False
        cmdAdmin.Visible = False

        ' フォーム上のすべてのキーイベントを取得
        KeyPreview = True
        ' フォームを前面にする
        TopMost = True

    End Sub

    ''' <summary>
    ''' Decides from the command line and the launch drive whether connecting is allowed, and sets
    ''' the input state to match.
    ''' </summary>
    Private Sub frmRmtConn_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown

        Dim strMsg As String = ""
        Dim args() As String
        Dim bolHDD As Boolean = False           ' 修正用PCの場合 True
        Dim bolGalratec As Boolean = False        ' Galratec 管理者の場合 True


        '▼▼▼▼ 2019/11/1 初回起動時の処理 ▼▼▼▼    
        If mbolShown = True Then GoTo END_PROC

        strMsg = ""
        'コマンドライン引数を取得する
        args = System.Environment.GetCommandLineArgs()

        bolHDD = False
        bolGalratec = False

        ' Set before any checks so the preparation never runs twice.
        mbolShown = True
        Call pEnabledCommandBoutton(Me, False, False, True)

        pShowMessageLabel(Me, lblMessage, True, "準備中です...", 3)

        ' args(0) is the executable path, so a length of 1 means no arguments; only args(1) is
        ' examined, case-insensitively.
        If args.Length = 1 Then
        Else
            ' 修正用PCの場合 "HDD"
            If args(1).ToLower = "hdd" Then
                bolHDD = True
            ElseIf args(1).ToLower = "galratec" Then
                bolGalratec = True
            End If

        End If

        ' The "hdd" argument counts as a passed drive check, so the program may run from a fixed
        ' disk.
        If bolHDD = True Then pRetVal = eRetCode.ok Else pRetVal = ChkUSB()
        ' Admin mode needs both the second recognised argument and this exact Windows user name;
        ' it shows cmdAdmin, drops TopMost and bypasses the drive and profile checks entirely.
        If pGetUserName.ToLower = "nasubyjp" And bolGalratec = True Then
            mbolAdmin = True
            cmdAdmin.Visible = True
            Me.TopMost = False
        Else
            If pRetVal = eRetCode.ok Then
                ' Only the file's existence is checked here; its contents are parsed on each
                ' connect by pGetSaveVPNProfile.
                pRetVal = pChk_File(pFILE_PROFILE)
                If pRetVal <> eRetCode.ok Then
                    strMsg = "設定ファイルが存在しません."
                    strMsg = strMsg & vbCrLf
                    strMsg = strMsg & "管理者に確認してください."
                    ' With the profile missing, the fields stay editable and connect stays
                    ' visible; only the warning below is shown.
                    txtUserId.ReadOnly = False
                    txtPassWord.ReadOnly = False
                    txtIpAddress.ReadOnly = False
                    cmdConnect.Visible = True
                End If
            Else
                ' Not on a removable drive: the inputs become read-only and connect is hidden,
                ' leaving only close.
                strMsg = "USBメモリ以外では動作しません."
                txtUserId.ReadOnly = True
                txtPassWord.ReadOnly = True
                txtIpAddress.ReadOnly = True
                cmdConnect.Visible = False
            End If

            If strMsg.Length = 0 Then

            Else
                ' Either warning also hides the lock checkbox and makes sure close can be pressed.
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ChkLock.Visible = False
                cmdClose.Enabled = True

            End If

        End If

        ' Re-enables the command buttons on both the admin and the normal path.
        Call pEnabledCommandBoutton(Me, True, False, True)

END_PROC:
        ' Reached on the first run and on the early jump, so the label is always hidden.
        pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)


    End Sub

    ''' <summary>
    ''' Needs KeyPreview (set in Load) to see Enter before the focused box does.
    ''' </summary>
    Private Sub frmRmtConn_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only a Modifiers value of exactly Shift moves focus backwards; Ctrl+Enter or Alt+Enter
        ' move forwards.
        If e.KeyCode = Keys.Enter Then
            ' Shiftキーが押されているか調べる
            Dim bolForward As Boolean = (e.Modifiers <> Keys.Shift)
            ' 次のコントロールにフォーカスを移動する
            Me.SelectNextControl(Me.ActiveControl, bolForward, True, True, True)
            ' イベントをキャンセルする
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Opens frmAdminTool modally and hides this form until it closes. The button is only shown in
    ''' admin mode.
    ''' </summary>
    Private Sub cmdAdmin_Click(sender As System.Object, e As System.EventArgs) Handles cmdAdmin.Click

        txtUserId.Text = "admin"
        txtPassWord.Text = "admin"
        txtIpAddress.Text = "admin"

        If txtUserId.Text.Trim.ToLower = "admin" And txtPassWord.Text.Trim.ToLower = "admin" And txtIpAddress.Text.Trim.ToLower = "admin" Then

            Dim frm As New frmAdminTool

            ' The device panel of the tool is visible only in admin mode.
            frm.PanDevAdmin.Visible = mbolAdmin
            Me.Visible = False
            frm.ShowDialog()
            Me.Visible = True
            Exit Sub

        Else

        End If

    End Sub

    ''' <summary>
    ''' Runs the full session: validate, load the profile, pre-check the network, rebuild and dial
    ''' the VPN entry, run mstsc until it exits, then copy logs and tear everything down.
    ''' </summary>
    Private Sub cmdConnect_Click(sender As System.Object, e As System.EventArgs) Handles cmdConnect.Click

        Dim strMsg As String = ""
        Dim dateStart As Date = Now()
        Dim sglSeconds As Single = 0
        ' When all three trimmed fields equal this setting (case-insensitive), the admin tool
        ' opens instead of a connection.
        Dim strAdminWord As String = My.Settings.strAdminWord.ToLower

        txtUserId.Focus()
        lstLog.Items.Clear()

        If txtUserId.Text.Trim.ToLower = strAdminWord And txtPassWord.Text.Trim.ToLower = strAdminWord And txtIpAddress.Text.Trim.ToLower = strAdminWord Then

            Dim frm As New frmAdminTool

            frm.PanDevAdmin.Visible = mbolAdmin
            Me.Visible = False
            frm.ShowDialog()
            Me.Visible = True

            Exit Sub
        End If

        ' A validation failure jumps to LABEL_001, which re-enables the controls and clears
        ' mbolEvents.
        pRetVal = ChkForm()

        If pRetVal = eRetCode.failed Then

            GoTo LABEL_001

        End If

        '----------------------------------------------------------------------------------------------
        ' ログファイル(<userid>_<YYYYMMDDHHmmSS>.txt)
        '----------------------------------------------------------------------------------------------
        mFileNmLog = txtUserId.Text.Trim.ToLower()

        '----------------------------------------------------------------------------------------------
        ' VPN接続情報の取得
        '----------------------------------------------------------------------------------------------
        pRetVal = pGetSaveVPNProfile(True, True)

        ' A profile failure returns before any control is disabled; pGetSaveVPNProfile has already
        ' shown its message.
        If pRetVal = eRetCode.failed Then

            txtUserId.Focus()
            Exit Sub

        End If

        ' Re-entry guard: AddLog and the sleeps call DoEvents, so a second click could otherwise
        ' start a parallel session.
        If mbolEvents = True Then Exit Sub

        mbolEvents = True


        EnableControl(False)

        ' This label message is cleared at LABEL_001 or on the early exit below.
        pShowMessageLabel(Me, lblMessage, True, "処理中です...", 4)

        '▼▼▼▼ 2019/09/06 VPN_Createより上部に移設 ▼▼▼▼
        AddLog("準備中です.(最大:60秒ほどかかります.) 開始 = " & Now.ToString("HH:mm:ss"), True, True)

        '▼▼▼▼ 2019/11/2 事前チェック処理の追加 ▼▼▼▼
        ' VPN接続先の事前チェック
        pRetVal = ChkConnectShareFolder(pinfVPNRec.SHARE_USER)

        ' A successful probe write to the share means the VPN-side network is reachable before any
        ' VPN is dialled, so the run stops. The first AddLog call has already opened the log, so
        ' it is closed here.
        If pRetVal <> eRetCode.failed Then

            strMsg = "VPN接続先のネットワークに接続済みのようです."
            strMsg = strMsg & vbCrLf & "コンピュータを再起動してください."
            strMsg = strMsg & vbCrLf & "処理を中止します."

            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            AddLog("VPN接続先のローカルネットワークに接続されている.", True, True)

            mbolEvents = False
            EnableControl(True)
            pShowMessageLabel(Me, lblMessage, False, "処理中です...", 4)

            ' The writer exists only if the earlier AddLog managed to open the file.
            If mbolLogPut = False Then Exit Sub

            Try
                mSwLog.Close()
                mbolLogPut = False
                mbolLogErr = False
            Catch ex As Exception
            End Try

            Exit Sub

        End If


        ' Cleared so VPN_Connect shows only a date read in this run.
        txtFirstYMD.Text = ""
        '----------------------------------------------------------------------------------------------
        ' ログファイルの作成&出力
        '----------------------------------------------------------------------------------------------
        AddLog("初期化中です.", True, True)

        ' Writes the machine header only to the log file, not to the list box.
        Call PutComputerInfoToLog()

        '------------------------------------------------------------------------------------------------------
        ' VPN準備処理（エントリーがある場合 => 一旦削除）
        '------------------------------------------------------------------------------------------------------
        AddLog("エントリーを確認中です.", True, True)

        System.Windows.Forms.Application.DoEvents()

        ' Removes any leftover entry of the same name first. Errors are not shown because usually
        ' nothing is there; disconnect comes before removal.
        pRetVal = VPN_DisConnect(False)

        Call VPN_Remove(False)


        System.Windows.Forms.Application.DoEvents()

        '------------------------------------------------------------------------------------------------------
        ' VPNエントリー作成
        '------------------------------------------------------------------------------------------------------
        AddLog("エントリーを作成中です.", True, True)
        ' On failure nothing was dialled, so LABEL_CLOSE skips the VPN teardown and only closes
        ' the log.
        pRetVal = VPN_Create()

        If pRetVal = eRetCode.failed Then
            AddLog("エントリーを作成中に失敗しました.", True, True)
            GoTo LABEL_CLOSE
        End If
        AddLog("エントリーを作成しました.", True, True)


        '------------------------------------------------------------------------------------------------------
        ' VPN接続
        '------------------------------------------------------------------------------------------------------
        AddLog("接続中です...", True, True)
        ' A failed dial or an expired first-use period goes to ENTRY_DEL, which removes the entry
        ' but skips the log copy.
        pRetVal = VPN_Connect()

        If pRetVal = eRetCode.failed Then
            AddLog("接続に失敗しました.", True, True)
            GoTo ENTRY_DEL
        End If


        '------------------------------------------------------------------------------------------------------
        ' リモート開始
        '------------------------------------------------------------------------------------------------------
        ChkLock.Checked = True
        AddLog("リモート接続を開始します.", True, True)
        ' Restarted here so the usage time covers only the remote desktop session, not the setup.
        dateStart = Now()

        ' Returns only after no mstsc process remains, so the rest of this method runs after the
        ' user ends the session.
        Call OpenRemoteApp()

        txtPrevTime.Text = Now.ToString("yyyy/MM/dd HH:mm")

        ' Whole seconds. 45 s logs "45 秒"; exactly 60 s stays in seconds; 170 s is 2.83 min and
        ' logs "3 分".
        sglSeconds = DateDiff(DateInterval.Second, dateStart, Now())

        If sglSeconds > 60 Then
            AddLog("利用時間: " & (sglSeconds / 60).ToString("0") & " 分", True, True)

        Else
            AddLog("利用時間: " & sglSeconds.ToString("0") & " 秒", True, True)
        End If


        AddLog("リモート接続の終了処理中です...", True, True)

        ' Admin sessions keep the log open and skip the log copy; LABEL_CLOSE closes it later.
        If mbolAdmin = True Then GoTo ENTRY_DEL
        ' Closing flushes and releases the current log before CopyLog moves every file in the log
        ' folder.
        If mbolLogPut = True Then
            Try
                mSwLog.Close()
                mbolLogPut = False
                mbolLogErr = False
            Catch ex As Exception
            End Try
        End If

        ' ログファイルのコピー
        Call CopyLog()

        '------------------------------------------------------------------------------------------------------
        ' VPN切断処理
        '------------------------------------------------------------------------------------------------------
ENTRY_DEL:
        ' Messages are on here, unlike the silent pre-cleanup before VPN_Create.
        pRetVal = VPN_DisConnect(True)

        ' List box only: the file is already closed, and a file write would open a new log.
        AddLog("切断しました...", True, False)
        ' VPN_DisConnect does not wait for rasdial, so this pause gives the disconnect time before
        ' the entry is removed.
        pSleepDoEvents(2000)

        Call VPN_Remove(True)

        System.Windows.Forms.Application.DoEvents()

        If mbolAdmin = True Then GoTo SKIP_PUT
        ' Deletes stored credentials for the non-admin path; CopyLog and VPN_Connect also call it
        ' after their share access.
        Call ExecuteCmdkey()

SKIP_PUT:
        ' Also reached after a failed dial, so txtPrevTime is saved only as far as it was last
        ' set.
        Call GetSaveFormSetting(eGetSave.eSave)
        ' Arms the teardown in the Closing handler.
        mbolConnecting = True

LABEL_CLOSE:
        ' The log is still open on the admin path and on the VPN_Create failure path.
        If mbolLogPut = False Then
            GoTo LABEL_001
        End If

        Try
            mSwLog.Close()
            mbolLogPut = False
            mbolLogErr = False
        Catch ex As Exception
        End Try


LABEL_001:
        ' Common exit for every path: restores focus, labels and controls.
        If ChkLock.Checked Then txtIpAddress.Focus()
        Me.lblMessageStatus.Text = ""
        System.Windows.Forms.Application.DoEvents()
        pShowMessageLabel(Me, lblMessage, False, "処理中です...", 3)

        EnableControl(True)
        ' Cleared last so no second run can start while controls are still being restored.
        mbolEvents = False

    End Sub

    ''' <summary>
    ''' Closing triggers frmRmtConn_Closing, which tears down a completed session.
    ''' </summary>
    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Locking keeps the user ID and password read-only but leaves the IP box editable, so focus
    ''' moves there.
    ''' </summary>
    Private Sub ChkLock_CheckedChanged(sender As Object, e As EventArgs) Handles ChkLock.CheckedChanged
        txtUserId.ReadOnly = ChkLock.Checked
        txtPassWord.ReadOnly = ChkLock.Checked
        If ChkLock.Checked Then
            ChkLock.BackColor = Color.LightGreen
            txtIpAddress.Focus()
        Else
            ChkLock.BackColor = Me.BackColor
            txtUserId.Focus()

        End If


    End Sub

    ''' <summary>
    ''' Enter and Escape characters are dropped in the three boxes; Enter navigation is handled by
    ''' the form's KeyDown.
    ''' </summary>
    Private Sub Text_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
        Handles txtUserId.KeyPress, txtPassWord.KeyPress, txtIpAddress.KeyPress
        ' 入力された文字がEnterキーの時は、イベントをキャンセルする
        If e.KeyChar = vbCr OrElse e.KeyChar = ChrW(Keys.Escape) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Shared focus handler for the three boxes.
    ''' </summary>
    Private Sub Text_GotFocus(ByVal sender As Object, ByVal e As EventArgs) _
        Handles txtUserId.GotFocus, txtPassWord.GotFocus, txtIpAddress.GotFocus

        Dim txt As TextBox

        ' Relies on the active control being one of the three text boxes this handler is wired to.
        txt = Me.ActiveControl
        ' IME off for alphanumeric credential entry; an existing value is selected so typing
        ' replaces it.
        txt.ImeMode = Windows.Forms.ImeMode.Off
        If txt.Text.Length = 0 Then Exit Sub
        txt.SelectAll()

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/09/08
    ' 機能   ： ログの出力
    '-----------------------------------------------------------------------------------------
    Private Sub AddLog(ByVal strMsg As String, Optional ByVal bolListBox As Boolean = True, Optional ByVal bolLogFile As Boolean = True)

        ' Writes one message to the status label and list box, to the log file, or to both. The
        ' file opens on first use and is named from mFileNmLog, so mFileNmLog must be set before
        ' the first file write.
        Dim strFolderPath As String = ""
        Dim strFileNm As String = ""

        ' List-box-only calls never open a file.
        If bolLogFile = False Then GoTo SKIP_LOGOPEN

        ' ログファイルオープン
        If mbolLogErr = True Then GoTo SKIP_LOGOPEN
        ' For user ID "abc" the file is "abc_" plus the 14-digit timestamp plus ".txt" in the log
        ' folder; False overwrites any file of that name.
        If mbolLogPut = False Then
            strFolderPath = GetPathLog()
            strFileNm = mFileNmLog & "_" & Format(Now(), "yyyyMMddHHmmss") & ".txt"
            strFileNm = pAdd_PathFileNet(strFolderPath, strFileNm)
            Try
                mSwLog = New System.IO.StreamWriter(strFileNm, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
                mbolLogPut = True
            Catch ex As Exception
                ' Further attempts are skipped until a close resets mbolLogErr.
                mbolLogErr = True
            End Try
        End If

        '----------------------------------------------------------------------------------------------
        ' ログファイルへの追記
        '----------------------------------------------------------------------------------------------
SKIP_LOGOPEN:
        If bolListBox = False Then GoTo SKIP_LOGLISTBOX
        lblMessageStatus.Text = strMsg
        Me.lstLog.Items.Add(" " & strMsg)
        ' Selecting the last item scrolls the list to the newest message.
        Me.lstLog.SelectedIndex = Me.lstLog.Items.Count - 1

SKIP_LOGLISTBOX:
        If bolLogFile = False Then GoTo SKIP_LOG
        If mbolLogPut = True Then
            Try
                ' Each line is a timestamp, a tab, then the message.
                mSwLog.WriteLine(Now().ToString("yyyy/MM/dd HH:mm:ss") + vbTab + strMsg)
            Catch ex As Exception
                ' One failed write stops all later file writes in this log.
                mbolLogErr = True
            End Try
        End If

SKIP_LOG:
        ' Repaints the label and list during long blocking steps.
        System.Windows.Forms.Application.DoEvents()

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/08/27
    ' 機能   ： コントロールの使用可・不可
    '-----------------------------------------------------------------------------------------
    Private Sub EnableControl(ByVal bolOn As Boolean)
        ' A checked lock keeps the user ID and password read-only whatever bolOn is.
        If ChkLock.Checked Then
            txtUserId.ReadOnly = True
            txtPassWord.ReadOnly = True
        Else
            txtUserId.ReadOnly = Not bolOn
            txtPassWord.ReadOnly = Not bolOn

        End If

        ' The IP box always follows bolOn.
        txtIpAddress.ReadOnly = Not bolOn

        pEnabledCommandBoutton(Me, bolOn, False, True)
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/08/25
    ' 機能   ： 入力チェック
    '-----------------------------------------------------------------------------------------
    Private Function ChkForm() As eRetCode

        ' Returns ok unless a check sets a message. The first failing check wins and focuses its
        ' box.
        ChkForm = eRetCode.ok
        Dim strMsg As String = ""

        If txtUserId.Text.Trim.Length = 0 Then
            strMsg = "ユーザーIDが未設定です."
            txtUserId.Focus()

            GoTo END_PROC
        End If

        If txtPassWord.Text.Trim.Length = 0 Then
            strMsg = "パスワードが未設定です."
            txtPassWord.Focus()

            GoTo END_PROC
        End If

        ' The IP address is optional: an empty box passes, and a non-empty one must pass
        ' pIsIpAddress.
        If pIsIpAddress(txtIpAddress.Text) = eRetCode.failed And txtIpAddress.Text.Trim.Length > 0 Then
            strMsg = "IPアドレスが正しくありません."
            txtIpAddress.Focus()

            GoTo END_PROC
        End If


END_PROC:

        ' Only failures show a dialog.
        If strMsg.Length = 0 Then
            Exit Function
        Else
            ChkForm = eRetCode.failed
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/09/06
    ' 機能   ： USBメモリ の接続を確認
    '-----------------------------------------------------------------------------------------
    Private Function ChkUSB() As eRetCode

        ' Returns ok only when the program's own drive letter is a removable drive.
        ChkUSB = eRetCode.failed

        Dim strWmiSystem As String = "root\CIMV2"
        Dim strWmiQuery As String = _
            "SELECT * FROM Win32_DiskDrive where InterfaceType='USB'"

        Dim strText As String = ""

        Dim strWqlText As String = ""
        Dim intCnt As Integer = 0

        ' The drive letter of the program path, for example "e" for a program under E:.
        Dim currPath As String = pGetAppPath.Substring(0, 1).ToLower
        Dim checkPath As String = ""
        Dim rec() As basSystemInfo.pinfDrv = Nothing

        Try

            ' WMI errors are ignored; the result below does not use the records gathered here.
            With New ManagementObjectSearcher(strWmiSystem, strWmiQuery).Get.GetEnumerator
                While .MoveNext

                    With CType(.Current, ManagementObject)
                        ' Grows the array by one per USB disk; a second call would append after
                        ' the existing records.
                        mintinfUSBRec += 1
                        ReDim Preserve minfUSBRec(mintinfUSBRec)
                        minfUSBRec(mintinfUSBRec).strCaption = CStr(.GetPropertyValue("Caption"))
                        minfUSBRec(mintinfUSBRec).strSerial = CStr(.GetPropertyValue("SerialNumber"))
                        minfUSBRec(mintinfUSBRec).strModel = CStr(.GetPropertyValue("Model"))
                        minfUSBRec(mintinfUSBRec).strDeviceId = CStr(.GetPropertyValue("DeviceID"))

                    End With

                End While
            End With

        Catch ex As Exception
        End Try

        ' The result is decided from this drive list, not from the WMI records.
        pRetVal = basSystemInfo.pGetDriveInfo(rec, "")

        For intCnt = 0 To rec.Length - 1

            checkPath = rec(intCnt).Name.ToLower

            ' The drive Name is lowercased and compared with the bare letter, so only a Name equal
            ' to that letter matches.
            If checkPath = currPath Then
                If rec(intCnt).TypeNum = System.IO.DriveType.Removable Then
                    ChkUSB = eRetCode.ok
                    Exit For
                End If
            End If

        Next

    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/11/02
    ' 機能   ： VPNで接続する先の確認
    '-----------------------------------------------------------------------------------------
    Private Function ChkConnectShareFolder(ByVal strShare As String) As eRetCode

        ' Probes reachability by creating and deleting temp_<user id>.txt in the log share; any
        ' exception returns failed.
        ChkConnectShareFolder = eRetCode.failed

        ' The path is built from the profile's log share.
        Dim strPath As String = pAdd_PathFileNet(pinfVPNRec.SHARE_LOG, "temp_" & Me.txtUserId.Text & ".txt")

        Try
            Dim sw As New System.IO.StreamWriter(strPath, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            sw.WriteLine("------------------------------------------------------")
            sw.WriteLine("# File Make Date:" + Format(Now, "yyyy/MM/dd HH:mm:ss"))
            sw.WriteLine("------------------------------------------------------")

            sw.Close()

            ' 作成したファイルを削除する
            pFileDelete(strPath, "")

            ChkConnectShareFolder = eRetCode.ok
        Catch ex As Exception
        End Try

    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/09/08
    ' 機能   ： ログファイルのコピー
    '-----------------------------------------------------------------------------------------
    Private Sub CopyLog()

        ' Moves every local log file to the profile's log share, deleting local copies only after
        ' their copy succeeds.
        Dim pathLog As String = GetPathLog()
        Dim pathDst As String = pinfVPNRec.SHARE_LOG
        Dim aryDir() As String = Nothing
        Dim aryDel() As String = Nothing
        Dim strCopyPath As String = ""
        Dim intCntDel As Integer = -1
        Dim strDomain As String = pinfVPNRec.DOMAIN.Trim
        Dim intCnt As Integer = 0

        '▼▼▼▼ 2019/09/08 ドメイン情報の追加 ▼▼▼▼
        If strDomain.Length = 0 Then

        ElseIf strDomain.IndexOf("\") = -1 Then
            ' The domain becomes a prefix for the user ID: "DOM" becomes "DOM\". An empty value or
            ' one that already has a backslash is left as is.
            strDomain = strDomain & "\"
        Else

        End If


        ' If the share cannot be reached, the logs stay local and are picked up by a later run.
        pRetVal = ShareConnect(pinfVPNRec.SHARE_LOG, strDomain)
        If pRetVal = eRetCode.failed Then
            ' VPN先のネットワークに接続できなかったら戻る
            Exit Sub
        End If


        '----------------------------------------------------------------------------------
        ' ログファイルの移動
        '----------------------------------------------------------------------------------
        Try

            ' Includes subfolders; each file is copied to the share under its file name alone.
            aryDir = System.IO.Directory.GetFiles(pathLog, "*", System.IO.SearchOption.AllDirectories)

            For intCnt = 0 To aryDir.Length - 1
                strCopyPath = pAdd_PathFileNet(pathDst, pGetFilePathName2FileNameNet(aryDir(intCnt)))
                ' A failed copy is skipped, and that file stays local.
                pRetVal = pFileDeleteCopy(aryDir(intCnt), strCopyPath)

                If pRetVal = eRetCode.failed Then
                    Continue For
                End If

                intCntDel += 1
                ReDim Preserve aryDel(intCntDel)
                aryDel(intCntDel) = aryDir(intCnt)
            Next

            ' コピーしていないときは削除しない
            If intCntDel = -1 Then
            Else
                ' Deletes only the files whose copy succeeded.
                For intCnt = 0 To aryDel.Length - 1
                    pFileChkDelete(aryDel(intCnt), "")
                Next
            End If

        Catch ex As Exception
        End Try

        ' Runs even after an exception in the copy loop, so the share is disconnected and the
        ' credentials deleted.
        ShareDisConnect(pinfVPNRec.SHARE_LOG)
        Call ExecuteCmdkey()


    End Sub

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/09/06
    ' 機能   ： ログファイルのディレクトリ名称の取得
    '-----------------------------------------------------------------------------------------
    Private Function GetPathLog() As String

        ' Creates the folder on every call, so callers can write into it at once.
        Dim strFolderPath As String = pAdd_PathFile(pGetAppPath(), "log")
        pCreateFolder(strFolderPath)
        Return strFolderPath

    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/08/26
    ' 機能   ： コンピュータ情報をログ保存
    '-----------------------------------------------------------------------------------------
    Private Sub PutComputerInfoToLog()


        '----------------------------------------------------------------------------------------------
        ' コンピュータ情報(ほかに補足したいものがあれば、ログファイルの最後に追記して追記してください)
        '----------------------------------------------------------------------------------------------
        Dim strDrv As String = ""
        ' Writes a machine summary to the log file only; the password is never written.
        Dim dblTotalMemory As Double = 0
        Dim drvs As System.IO.DriveInfo() = System.IO.DriveInfo.GetDrives()
        Dim strDriveLetter As String = ""
        Dim dblFixedTotal As Double = 0
        Dim dblFixedFree As Double = 0

        AddLog("--------------------------------------------------------", False, True)
        AddLog("ソフト名       : " & pGetAppExeName(), False, True)
        AddLog("バージョン     : " & pGetAppVersion(True), False, True)
        AddLog("コンピュータ名 : " & pGetComputerName(), False, True)
        AddLog("ユーザー名     : " & pGetUserName(), False, True)
        AddLog("", False, True)
        AddLog("OS FullName    : " & My.Computer.Info.OSFullName, False, True)
        AddLog("OS Platform    : " & My.Computer.Info.OSPlatform, False, True)
        AddLog("OS Version     : " & My.Computer.Info.OSVersion, False, True)
        AddLog("", False, True)

        ' メモリー(空き)
        dblTotalMemory = My.Computer.Info.AvailablePhysicalMemory
        ' Bytes over 1024² give MB: 8,589,934,592 bytes logs "8,192 MB".
        AddLog("メモリ(空き)   : " & Format(dblTotalMemory / (1024 ^ 2), "#,##0") & " MB", False, True)

        ' メモリー(容量)
        dblTotalMemory = My.Computer.Info.TotalPhysicalMemory
        AddLog("メモリ(容量)   : " & Format(dblTotalMemory / (1024 ^ 2), "#,##0") & " MB", False, True)

        Try
            For Each info As System.IO.DriveInfo In drvs

                ' The first character of the drive name is used as its letter.
                strDriveLetter = Mid(info.Name, 1, 1)

                ' ドライブが存在しているか?
                pRetVal = pDriveExists(strDriveLetter)
                If pRetVal = eRetCode.failed Then
                    GoTo SKIP_DRIVE
                End If

                ' Only the fixed drive C is measured; the jump to END_DRV leaves the loop as soon
                ' as it is found, and other drive types do nothing.
                Select Case info.DriveType
                    Case System.IO.DriveType.Unknown '不明
                    Case System.IO.DriveType.NoRootDirectory 'ドライブへのパスがない
                    Case System.IO.DriveType.Removable '外部記憶装置
                    Case System.IO.DriveType.Fixed '固定ドライブ
                        If strDriveLetter = "C" Then
                            dblFixedTotal = info.TotalSize
                            dblFixedFree = info.AvailableFreeSpace
                            GoTo END_DRV
                        End If

                    Case System.IO.DriveType.Network  'LANカードを持つ機器に含まれる外部記憶装置
                    Case System.IO.DriveType.CDRom  ' CDドライブ|DVDドライブ|BDドライブ
                    Case System.IO.DriveType.Ram  '空きのないRAMドライブ
                End Select

SKIP_DRIVE:
            Next
END_DRV:

        Catch ex As Exception
        End Try

        AddLog("", False, True)
        ' Bytes over 1024³ give GB: 256,060,514,304 bytes is 238.47 and logs "238.5 GB". Without a
        ' fixed C drive both lines log 0.0.
        AddLog("Cドライブ(空き): " & Format(dblFixedFree / (1024 ^ 3), "#,##0.0") & " GB", False, True)
        AddLog("Cドライブ(容量): " & Format(dblFixedTotal / (1024 ^ 3), "#,##0.0") & " GB", False, True)

        AddLog("", False, True)

        AddLog("ユーザー名     : " & Me.txtUserId.Text.Trim, False, True)
        ' A fixed placeholder stands in for the password.
        AddLog("パスワード     : <セキュリティ上保持しない>", False, True)
        AddLog("IPADDRESS指定  : " & Me.txtIpAddress.Text.Trim, False, True)
        AddLog("--------------------------------------------------------", False, True)


    End Sub

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/09/30
    ' 機能   ： 初回接続日の取得
    '-----------------------------------------------------------------------------------------
    Private Function GetConnectFirstYMD(ByVal strFile As String) As String

        ' Returns the last valid "Date:" value in the file as yyyy/MM/dd, or "" when there is none
        ' or the file cannot be read.
        Dim strRtn As String = ""
        Dim strRead As String = ""
        Dim intColon As Integer = 0
        Dim dblNendo As Double = 0
        Dim strKey As String = ""
        Dim strData As String = ""
        Dim bolGet As Boolean = False

        Try

            Dim sr As New System.IO.StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try

                Do
                    strRead = sr.ReadLine()

                    ' Nothing = "" is True in VB, so at end of file this jumps to the Loop Until
                    ' test, which sees Nothing and ends the loop.
                    If strRead = "" Then Continue Do
                    intColon = InStr(strRead, ":")

                    If intColon <= 0 Then Continue Do
                    ' The split is at the first colon only: in "Date:" followed by a time the key
                    ' is "Date:", and the time's own colons stay in the data.
                    strKey = Mid(strRead, 1, intColon)
                    strData = Mid(strRead, intColon + 1)

                    If UCase(strData) = "TRUE" Then
                        bolGet = True
                    Else
                        bolGet = False
                    End If

                    Select Case strKey
                        Case mKEY_DATE

                            ' Values that are not dates are ignored, so an earlier valid date is
                            ' kept.
                            If IsDate(strData) Then
                                strRtn = CDate(strData).ToString("yyyy/MM/dd")
                            End If

                    End Select

                Loop Until strRead Is Nothing
                sr.Close()
            Catch ex As Exception
            End Try

            sr.Close()
            Return strRtn

        Catch ex As Exception

            ' Opening errors go to the log file only and return the empty result.
            AddLog("GetConnectPrevYMD Error :" & ex.Message, False, True)
            Return strRtn
        End Try


    End Function
    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2017/05/10
    ' 機能   ： フォームの状態を保存する
    '-----------------------------------------------------------------------------------------
    Private Sub GetSaveFormSetting(ByVal bolGet As eGetSave)

        ' Reads or writes this form's ini file of KEY:value lines; the file name is the route
        ' executable name plus the form name.
        Dim strDir As String = pGetPath2GalratecAppSettingExeRoute()
        Dim strFileNm As String = ""
        Dim strFilePath As String = ""
        Dim strRead As String = ""
        Dim intColon As Integer = 0
        Dim dblNendo As Double = 0
        Dim strKey As String = ""
        Dim strData As String = ""
        Dim bolValue As Boolean = False

        strFileNm = pGetApp2RouteExecuteName() & "_" & Me.Name & ".ini"
        strFilePath = pAdd_PathFile(strDir, strFileNm)

        If bolGet = eGetSave.eGet Then

            ' With no file, the designer values stay.
            If System.IO.File.Exists(strFilePath) = False Then
                Exit Sub
            End If

            Dim sr As New System.IO.StreamReader(strFilePath, System.Text.Encoding.GetEncoding("Shift-JIS"))

            Try

                Do
                    strRead = sr.ReadLine()

                    ' Blank lines are skipped; at end of file the read returns Nothing, which also
                    ' equals "" and ends the loop.
                    If strRead = "" Then Continue Do
                    intColon = InStr(strRead, ":")

                    If intColon <= 0 Then Continue Do
                    ' As in the other readers, the key keeps its colon and only the first colon
                    ' splits.
                    strKey = Mid(strRead, 1, intColon)
                    strData = Mid(strRead, intColon + 1)

                    If UCase(strData) = "TRUE" Then
                        bolValue = True
                    Else
                        bolValue = False
                    End If

                    Select Case strKey
                        Case "USERID:"
                            txtUserId.Text = strData
                        Case "PASSWORD:"
                            ' The password and IP are stored as Base64 of UTF-8 text and decoded
                            ' here; the save path encodes them the same way.
                            txtPassWord.Text = pBase64Decord(strData, "UTF-8")
                        Case "IPADDRESS:"
                            txtIpAddress.Text = pBase64Decord(strData, "UTF-8")
                        Case "LOCK:"
                            ' Only "TRUE" in any case counts as checked. Setting it fires
                            ' ChkLock_CheckedChanged, which makes the credentials read-only.
                            ChkLock.Checked = bolValue
                        Case "PREVTIME:"
                            txtPrevTime.Text = strData


                    End Select

                Loop Until strRead Is Nothing
                sr.Close()
            Catch ex As Exception
            End Try

            ' The read path ends here; the rest of the method saves.
            Exit Sub
        End If

        '----------------------------------------------------------------------------------------------
        ' 設定の保存
        '----------------------------------------------------------------------------------------------

        If System.IO.File.Exists(strFilePath) = True Then

            Try
                ' The file is deleted and rewritten; if it survives deletion, nothing is saved.
                System.IO.File.Delete(strFilePath)
            Catch ex As Exception
            End Try

            If System.IO.File.Exists(strFilePath) = True Then
                Exit Sub
            End If

        End If

        Dim sw As New System.IO.StreamWriter(strFilePath, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

        Try

            sw.WriteLine("------------------------------------------------------")
            sw.WriteLine("# File Make Date:" + Format(Now, "yyyy/MM/dd HH:mm:ss"))
            sw.WriteLine("------------------------------------------------------")
            sw.WriteLine("USERID:" & Me.txtUserId.Text)
            sw.WriteLine("PASSWORD:" & pBase64Encord(Me.txtPassWord.Text, "UTF-8"))
            sw.WriteLine("IPADDRESS:" & pBase64Encord(Me.txtIpAddress.Text, "UTF-8"))
            ' Boolean.ToString writes "True" or "False", which the reader matches
            ' case-insensitively.
            sw.WriteLine("LOCK:" & Me.ChkLock.Checked.ToString)
            sw.WriteLine("PREVTIME:" & Me.txtPrevTime.Text)
            sw.Close()

        Catch ex As Exception
        End Try

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/11/01
    ' 機能   ： VPN接続情報の保存取得
    '-----------------------------------------------------------------------------------------
    Public Function pGetSaveVPNProfile(ByVal bolGet As Boolean, ByVal bolMsg As Boolean) As Boolean

        ' Reads (bolGet True) or writes the profile file beside the executable; bolMsg controls
        ' only the missing-file and missing-field dialogs.
        pGetSaveVPNProfile = eRetCode.failed

        Dim strFilePath As String = pAdd_PathFile(pGetPath2Exe, pFILE_PROFILE)

        Dim strRead As String = ""
        Dim strMsg As String = ""
        Dim intColon As Integer = 0
        Dim dblNendo As Double = 0
        Dim strKey As String = ""
        Dim strData As String = ""
        Dim bolGetDummy As Boolean = False
        Const strDummy As String = "<@@_@@>"

        Select Case bolGet

            Case True


                ' Cleared first so keys absent from the file leave empty values and fail the
                ' required-field check.
                With pinfVPNRec
                    .VPN_SERVER = ""
                    .VPN_KEY = ""
                    .DOMAIN = ""
                    .IP_ADDRESS = ""
                    .SHARE_USER = ""
                    .SHARE_LOG = ""
                End With

                '----------------------------------------------------------------------------------------------
                ' 設定の取得
                '----------------------------------------------------------------------------------------------
                If System.IO.File.Exists(strFilePath) = False Then
                    strMsg = "pGetSaveVPNProfile.(get)でエラーがありました."
                    strMsg = strMsg & vbCrLf & "設定ファイルが存在しません."
                    strMsg = strMsg & vbCrLf & "管理者に確認をしてください."
                    ' With bolMsg False, a missing file returns failed silently.
                    If bolMsg = False Then Exit Function
                    MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Function
                End If


                Dim sr As New System.IO.StreamReader(strFilePath, System.Text.Encoding.GetEncoding("Shift-JIS"))

                Try

                    Do
                        strRead = sr.ReadLine()

                        ' Same line rules as the other readers: blank lines skipped, end of file
                        ' ends the loop, split at the first colon.
                        If strRead = "" Then Continue Do
                        intColon = InStr(strRead, ":")

                        If intColon <= 0 Then Continue Do
                        strKey = Mid(strRead, 1, intColon)
                        strData = Mid(strRead, intColon + 1)

                        If UCase(strData) = "TRUE" Then
                            bolGetDummy = True
                        Else
                            bolGetDummy = False
                        End If

                        Select Case strKey
                            Case "KEY_1:"
                                ' Decoding reverses the save: Base64 to UTF-8 text, full-width
                                ' back to half-width, marker removed. A saved server "vpn1" comes
                                ' back as "vpn1". Full-width characters in the original value also
                                ' come back half-width.
                                pinfVPNRec.VPN_SERVER = StrConv(pBase64Decord(strData, "UTF-8"), VbStrConv.Narrow).Replace(strDummy, "")
                            Case "KEY_2:"
                                pinfVPNRec.VPN_KEY = StrConv(pBase64Decord(strData, "UTF-8"), VbStrConv.Narrow).Replace(strDummy, "")
                            Case "KEY_3:"
                                pinfVPNRec.DOMAIN = StrConv(pBase64Decord(strData, "UTF-8"), VbStrConv.Narrow).Replace(strDummy, "")
                            Case "KEY_4:"
                                pinfVPNRec.SHARE_USER = StrConv(pBase64Decord(strData, "UTF-8"), VbStrConv.Narrow).Replace(strDummy, "")
                            Case "KEY_5:"
                                pinfVPNRec.SHARE_LOG = StrConv(pBase64Decord(strData, "UTF-8"), VbStrConv.Narrow).Replace(strDummy, "")
                            Case "KEY_6:"
                                pinfVPNRec.IP_ADDRESS = StrConv(pBase64Decord(strData, "UTF-8"), VbStrConv.Narrow).Replace(strDummy, "")

                        End Select

                    Loop Until strRead Is Nothing
                    sr.Close()


                    ' チェック（必須項目チェックのみ）
                    If pinfVPNRec.VPN_SERVER.Trim.Length = 0 Or
                        pinfVPNRec.VPN_KEY.Trim.Length = 0 Or
                        pinfVPNRec.SHARE_USER.Trim.Length = 0 Or
                        pinfVPNRec.SHARE_LOG.Trim.Length = 0 Or
                        pinfVPNRec.IP_ADDRESS.Trim.Length = 0 Then

                        ' DOMAIN is the only optional value; any other empty one fails the load.
                        strMsg = "pGetSaveVPNProfile.(get)でエラーがありました."
                        strMsg = strMsg & vbCrLf & "設定情報が正しくありません."
                        strMsg = strMsg & vbCrLf & "管理者に確認をしてください."
                        If bolMsg = False Then
                        Else

                            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        End If
                        ' Logged even when the dialog is suppressed.
                        AddLog(strMsg, False, True)
                        Exit Function
                    End If

                    ' 解析終了
                    pGetSaveVPNProfile = eRetCode.ok

                Catch ex As Exception

                    strMsg = "pGetSaveVPNProfile.(get)でエラーがありました."
                    strMsg = strMsg & vbCrLf & " " & ex.Message
                    strMsg = strMsg & vbCrLf & "のエラーがありました."

                    ' A read or parse exception shows its dialog whatever bolMsg is.
                    MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    AddLog(strMsg, False, True)

                    Exit Function
                End Try


                Exit Function


            ' Save path: rewrites the whole file from the current pinfVPNRec values.
            Case Else
                '----------------------------------------------------------------------------------------------
                ' 設定の保存（既存アプリだったフォームを複製するため）
                '----------------------------------------------------------------------------------------------
                If System.IO.File.Exists(strFilePath) = True Then

                    Try
                        ' Deletion first; if the file survives, the save stops with failed.
                        System.IO.File.Delete(strFilePath)
                    Catch ex As Exception
                    End Try

                    If System.IO.File.Exists(strFilePath) = True Then
                        Exit Function
                    End If

                End If

                Dim sw As New System.IO.StreamWriter(strFilePath, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
                Try

                    sw.WriteLine("------------------------------------------------------")
                    sw.WriteLine("# File Make Date:" + Format(Now, "yyyy/MM/dd HH:mm:ss"))
                    sw.WriteLine("------------------------------------------------------")

                    ' The marker goes before the value for KEY_1 and KEY_2 and after it for the
                    ' others; the load's Replace removes it in either position.
                    sw.WriteLine("KEY_1:" & pBase64Encord(StrConv(strDummy & Me.pinfVPNRec.VPN_SERVER, VbStrConv.Wide), "UTF-8"))
                    sw.WriteLine("KEY_2:" & pBase64Encord(StrConv(strDummy & Me.pinfVPNRec.VPN_KEY, VbStrConv.Wide), "UTF-8"))
                    sw.WriteLine("KEY_3:" & pBase64Encord(StrConv(Me.pinfVPNRec.DOMAIN & strDummy, VbStrConv.Wide), "UTF-8"))
                    sw.WriteLine("KEY_4:" & pBase64Encord(StrConv(Me.pinfVPNRec.SHARE_USER & strDummy, VbStrConv.Wide), "UTF-8"))
                    sw.WriteLine("KEY_5:" & pBase64Encord(StrConv(Me.pinfVPNRec.SHARE_LOG & strDummy, VbStrConv.Wide), "UTF-8"))
                    sw.WriteLine("KEY_6:" & pBase64Encord(StrConv(Me.pinfVPNRec.IP_ADDRESS & strDummy, VbStrConv.Wide), "UTF-8"))

                    sw.Close()

                    ' 設定保存終了
                    pGetSaveVPNProfile = eRetCode.ok


                Catch ex As Exception

                    strMsg = "pGetSaveVPNProfile.(save)でエラーがありました."
                    strMsg = strMsg & vbCrLf & " " & ex.Message
                    strMsg = strMsg & vbCrLf & "のエラーがありました."

                    MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    AddLog(strMsg, False, True)

                    Exit Function

                End Try

        End Select

    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/08/23
    ' 機能   ： VPN(Windows10標準)が登録されているかチェック
    '-----------------------------------------------------------------------------------------
    Private Function ChkVPN() As eRetCode

        ' Returns ok when a VPN connection listed by Get-VpnConnection has the name mVPN_NAME,
        ' compared without case.
        ChkVPN = eRetCode.failed

        Dim strPsCmdLine As String = ""
        Dim strErr As String = ""
        Dim strName As String = ""

        Dim eachObj As System.Management.Automation.PSObject
        Dim objList As Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
        Dim runspace As System.Management.Automation.RunspaceInvoke

        Try

            strPsCmdLine = "Get-VpnConnection"
            runspace = New System.Management.Automation.RunspaceInvoke()
            objList = runspace.Invoke(strPsCmdLine)

            For Each eachObj In objList

                strName = pIn2String(eachObj.Members("Name").Value, False, "").ToLower


                If strName = mVPN_NAME.ToLower Then
                    ChkVPN = eRetCode.ok
                    Exit For
                End If
            Next

        Catch ex As Exception

            strErr = "ChkVPN.でエラーがありました."
            strErr = strErr & vbCrLf & " " & ex.Message
            strErr = strErr & vbCrLf & "のエラーがありました."

            ' Errors show a dialog and return failed.
            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            AddLog(strErr, False, True)


            Exit Function
        End Try

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： PowerShell の引数を単一引用符で囲む
    '-----------------------------------------------------------------------------------------
    Private Function PsQuote(ByVal strValue As String) As String

        ' The class covers the ASCII apostrophe and the four typographic single quotes, which
        ' PowerShell also treats as single quotes.
        Dim strPattern As String = "['" & ChrW(&H2018) & ChrW(&H2019) & ChrW(&H201A) & ChrW(&H201B) & "]"

        If strValue Is Nothing Then strValue = ""
        ' Each match is doubled inside single quotes, so "O'Neil" becomes 'O''Neil' and stays one
        ' literal argument; Nothing becomes ''.
        Return "'" & System.Text.RegularExpressions.Regex.Replace(strValue, strPattern, "$0$0") & "'"

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： コマンドライン引数を二重引用符で囲む
    '-----------------------------------------------------------------------------------------
    Private Function QuoteArg(ByVal strValue As String) As String

        Dim strEsc As String = ""

        If strValue Is Nothing Then strValue = ""
        ' Backslashes in front of a quote are doubled and the quote gets a backslash: a"b becomes
        ' a\"b, and a\"b becomes a\\\"b.
        strEsc = System.Text.RegularExpressions.Regex.Replace(strValue, "(\\*)""", "$1$1\""")
        ' Trailing backslashes are doubled so they do not escape the closing quote: C:\dir\
        ' becomes "C:\dir\\".
        strEsc = System.Text.RegularExpressions.Regex.Replace(strEsc, "(\\+)$", "$1$1")
        Return """" & strEsc & """"

    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/08/23
    ' 機能   ： VPN接続先の登録
    '-----------------------------------------------------------------------------------------
    Private Function VPN_Create() As eRetCode

        ' Registers mVPN_NAME for all users as an L2TP tunnel with the profile's server and
        ' pre-shared key; -Force replaces confirmation prompts.
        VPN_Create = eRetCode.failed

        Dim strPsCmdLine As String = ""
        Dim strErr As String = ""

        Dim eachObj As System.Management.Automation.PSObject
        Dim objList As Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
        Dim runspace As System.Management.Automation.RunspaceInvoke

        Try

            strPsCmdLine = "Add-VpnConnection -Name " & mVPN_NAME
            ' Server and key go through PsQuote so quotes in them cannot break the command text.
            strPsCmdLine = strPsCmdLine & " -ServerAddress " & PsQuote(pinfVPNRec.VPN_SERVER)
            strPsCmdLine = strPsCmdLine & " -AllUserConnection "
            strPsCmdLine = strPsCmdLine & " -Remember -TunnelType L2TP "
            strPsCmdLine = strPsCmdLine & " -L2tpPsk " & PsQuote(pinfVPNRec.VPN_KEY)
            strPsCmdLine = strPsCmdLine & " -Force -AuthenticationMethod PAP,CHAP"
            strPsCmdLine = strPsCmdLine & " -EncryptionLevel Optional"

            ' The admin log replaces the quoted key with asterisks; the text must match exactly
            ' what was appended above.
            If mbolAdmin = True Then AddLog(strPsCmdLine.Replace(" -L2tpPsk " & PsQuote(pinfVPNRec.VPN_KEY), " -L2tpPsk ********"), False, True)
            runspace = New System.Management.Automation.RunspaceInvoke()
            objList = runspace.Invoke(strPsCmdLine)

            For Each eachObj In objList

                strErr = "-"

            Next

            ' Ok as soon as Invoke returns without an exception.
            VPN_Create = eRetCode.ok

        Catch ex As Exception

            strErr = "VPN_Create.でエラーがありました."
            strErr = strErr & vbCrLf & " " & ex.Message
            strErr = strErr & vbCrLf & "のエラーがありました."

            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            AddLog(strErr, False, True)

            Exit Function
        End Try


    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/08/23
    ' 機能   ： VPN内容の削除
    '-----------------------------------------------------------------------------------------
    Private Function VPN_Remove(ByVal bolmsgPut As Boolean) As eRetCode

        ' Removes the all-users entry named mVPN_NAME without a prompt.
        VPN_Remove = eRetCode.failed

        Dim strPsCmdLine As String = ""
        Dim strErr As String = ""

        Dim eachObj As System.Management.Automation.PSObject
        Dim objList As Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
        Dim runspace As System.Management.Automation.RunspaceInvoke

        Try


            strPsCmdLine = "Remove-VpnConnection -Name " & mVPN_NAME
            strPsCmdLine = strPsCmdLine & " -AllUserConnection "
            strPsCmdLine = strPsCmdLine & " -Force -PassThru "

            If mbolAdmin = True Then AddLog(strPsCmdLine, False, True)
            runspace = New System.Management.Automation.RunspaceInvoke()
            objList = runspace.Invoke(strPsCmdLine)

            For Each eachObj In objList

                strErr = ""

            Next

            VPN_Remove = eRetCode.ok

        Catch ex As Exception

            ' With bolmsgPut False, errors (such as the entry not existing) return failed
            ' silently; the pre-cleanup before VPN_Create relies on this.
            If bolmsgPut = False Then Exit Function

            strErr = "VPN_Remove.でエラーがありました."
            strErr = strErr & vbCrLf & " " & ex.Message
            strErr = strErr & vbCrLf & "のエラーがありました."

            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            AddLog(strErr, False, True)

            Exit Function
        End Try


    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/08/23
    ' 機能   ： VPN接続
    '-----------------------------------------------------------------------------------------
    Private Function VPN_Connect() As eRetCode

        ' Dials the entry with the typed credentials, opens the user share, and checks or creates
        ' the per-user first-use file, which limits non-admin use to 14 days after first use.
        VPN_Connect = eRetCode.failed

        Dim myP As New System.Diagnostics.Process
        Dim strErr As String = ""
        Dim strTemp As String = pGetPath2AppTemp()
        Dim strFilePath As String = ""
        Dim strArg As String = ""
        Dim strDomain As String = pinfVPNRec.DOMAIN.Trim
        Dim strUserId As String = Me.txtUserId.Text
        Dim dateNow As Date = Now()
        Dim intDate As Integer = 0
        Dim bolStop As Boolean = False
        Dim sw As IO.StreamWriter = Nothing

        Me.txtFirstYMD.Visible = False

        '▼▼▼▼ 2019/09/08 ドメイン情報の追加 ▼▼▼▼
        If strDomain.Length = 0 Then

        ElseIf strDomain.IndexOf("\") = -1 Then
            ' The same domain rule as CopyLog: "DOM" becomes "DOM\".
            strDomain = strDomain & "\"
        Else

        End If

        Try
            ' rasdial is run from the system directory with no window; Start does not wait for it
            ' to finish.
            myP.StartInfo.FileName = System.IO.Path.Combine(System.Environment.SystemDirectory, "rasdial.exe")
            myP.StartInfo.UseShellExecute = False
            myP.StartInfo.RedirectStandardOutput = False
            myP.StartInfo.RedirectStandardInput = False
            myP.StartInfo.CreateNoWindow = True


            ' The user ID and password are quoted with QuoteArg so spaces and quotes reach rasdial
            ' intact.
            strArg = mVPN_NAME & " " & QuoteArg(strUserId) & " " & QuoteArg(Me.txtPassWord.Text)
            ' The admin log shows the command with the password masked.
            If mbolAdmin = True Then AddLog(mVPN_NAME & " " & QuoteArg(strUserId) & " ********", False, True)

            myP.StartInfo.Arguments = strArg
            myP.Start()

            ' A fixed one-second pause is the only wait before the share is opened.
            pSleepDoEvents(1000)

            ' VPN接続先のネットワークに接続する
            pRetVal = ShareConnect(pinfVPNRec.SHARE_USER, strDomain)
            ' Returns failed without disconnecting the share; the caller then removes the VPN
            ' entry.
            If pRetVal = eRetCode.failed Then
                ' VPN先のネットワークに接続できなかったら戻る
                Exit Function
            End If

            '----------------------------------------------------------------------------------------------
            ' 初回アクセス日をディレクトリから取得
            '----------------------------------------------------------------------------------------------
            If mbolAdmin = True Then AddLog(mVPN_NAME & " " & QuoteArg(strUserId) & " ********", False, True)

            ' rasdial is started again with the same arguments, followed by another one-second
            ' pause before the first-use file is read.
            myP.StartInfo.Arguments = strArg
            myP.Start()

            pSleepDoEvents(1000)

            ' The file name is the lowercased user ID plus ".txt" in the user share.
            strFilePath = pAdd_PathFile(pinfVPNRec.SHARE_USER, mFileNmLog & ".txt")
            pRetVal = pChk_File(strFilePath)


            If pRetVal = eRetCode.ok Then

                ' ファイルが存在する場合、初回接続日を取得する
                Me.txtFirstYMD.Text = GetConnectFirstYMD(strFilePath)

                If txtFirstYMD.Text.Length = 0 Then
                    Me.txtFirstYMD.Visible = False

                ElseIf IsDate(txtFirstYMD.Text) = True Then

                    ' Whole days since first use. If that was 20 days ago, 20 > 14 marks the box
                    ' red and stops non-admin users; exactly 14 still passes.
                    intDate = CInt(DateDiff(DateInterval.Day, CDate(txtFirstYMD.Text), dateNow))

                    If intDate > 14 Then

                        Me.txtFirstYMD.BackColor = Color.Red

                        ' Admin users still see the warning but are not stopped.
                        If mbolAdmin = True Then
                        Else
                            bolStop = True
                        End If

                        strErr = "初回利用日から " & intDate.ToString() & " 日経過しています."
                        strErr = strErr & vbCrLf & "管理者に接続の許可を得てください."
                        strErr = strErr & vbCrLf & "処理を終了します."
                        MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        AddLog(strErr, False, True)
                    End If

                    Me.txtFirstYMD.Visible = True

                End If

                System.Windows.Forms.Application.DoEvents()

            Else

                ' 存在しない場合、空ファイルを作成する
                sw = New System.IO.StreamWriter(strFilePath, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

                ' A new file records now as the first use under the key that GetConnectFirstYMD
                ' reads.
                sw.WriteLine(mKEY_DATE & Now.ToString("yyyy/MM/dd HH:mm:ss"))
                sw.WriteLine("UserID:" & Me.txtUserId.Text)
                sw.Close()
                If mbolAdmin = True Then AddLog("初回ログインファイルの作成", False, True)

            End If

            ' 初回接続日が 14日以上の場合は接続を中止する
            If bolStop = True Then
                ' An expired period returns failed, so the caller skips the session and removes
                ' the entry.
                VPN_Connect = eRetCode.failed
            Else
                VPN_Connect = eRetCode.ok
            End If

            ' Every path that reaches here, including a blocked one, disconnects the user share
            ' and deletes stored credentials.
            ShareDisConnect(pinfVPNRec.SHARE_USER)
            Call ExecuteCmdkey()


        Catch ex As Exception

            strErr = "VPN_Connect.でエラーがありました."
            strErr = strErr & vbCrLf & " " & ex.Message
            strErr = strErr & vbCrLf & "のエラーがありました."

            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            AddLog(strErr, False, True)

            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Maps the mount point of a share path with credentials made of the domain prefix plus the
    ''' trimmed user ID and password.
    ''' </summary>
    Private Function ShareConnect(ByVal strShare As String, ByVal strDomain As String) As eRetCode

        '------------------------------------------------------------------------------------------------------
        ' VPN先の共有フォルダ接続
        '------------------------------------------------------------------------------------------------------
        ShareConnect = eRetCode.failed
        ' Reset so GetShare starts a fresh recursion budget.
        mintCount = 0

        strShare = GetShare(strShare)
        ShareConnect = pConnectShare(strShare, strDomain & Me.txtUserId.Text.Trim, Me.txtPassWord.Text.Trim)

    End Function

    Private Function ShareDisConnect(ByVal strShare As String) As eRetCode

        '------------------------------------------------------------------------------------------------------
        ' VPN先の共有フォルダ切断
        '------------------------------------------------------------------------------------------------------
        ShareDisConnect = eRetCode.failed
        ' Reset for the same reason as in ShareConnect.
        mintCount = 0

        strShare = GetShare(strShare)
        ShareDisConnect = pDisConnectShare(strShare)

    End Function

    Private Function GetShare(ByVal strShare As String) As String

        ' Cuts a share path down to the folder to mount, recursing while it still has more than
        ' four backslashes.
        GetShare = strShare

        '------------------------------------------------------------------------------------------------------
        ' VPN先の共有フォルダのマウント先ディレクトリを特定する
        '------------------------------------------------------------------------------------------------------
        Dim strStem As String = strShare.Substring(2)
        Dim intCntChar As Integer = pCountChar(strShare, "\"c)

        ' After 50 recursion steps the current path is returned unchanged.
        If mintCount >= 50 Then Exit Function
        ' A path with a single backslash is returned as is.
        If intCntChar = 1 Then

            Exit Function

        End If

        '------------------------------------------------------------------------------------------------------
        ' VPN先の共有フォルダを再帰的に見つける
        '------------------------------------------------------------------------------------------------------
        GetShare = pGetFilePathName2PathNameNet(strShare)
        ' "\\srv\share\a\b\c" has 6 backslashes and is trimmed again; "\\srv\share\a" has 4 and is
        ' returned.
        intCntChar = pCountChar(GetShare, "\"c)

        If intCntChar > 4 Then
            mintCount += 1
            GetShare = GetShare(GetShare)
        End If

    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/08/23
    ' 機能   ： VPN切断
    '-----------------------------------------------------------------------------------------
    Private Function VPN_DisConnect(ByVal bolmsgPut As Boolean) As eRetCode

        ' Disconnects mVPN_NAME through the command shell running RASDIAL /disconnect; Start does
        ' not wait for it.
        VPN_DisConnect = eRetCode.failed

        Dim myP As New System.Diagnostics.Process
        Dim strErr As String = ""
        Dim strName As String = ""
        Dim strArg As String = ""

        Try
            myP.StartInfo.FileName = System.Environment.GetEnvironmentVariable("ComSpec")
            myP.StartInfo.UseShellExecute = False
            myP.StartInfo.RedirectStandardOutput = False
            myP.StartInfo.RedirectStandardInput = False
            myP.StartInfo.CreateNoWindow = True

            strArg = " /c RASDIAL " & mVPN_NAME & " /disconnect"
            If mbolAdmin = True Then AddLog(strArg, False, True)

            myP.StartInfo.Arguments = strArg
            myP.Start()

        Catch ex As Exception
            ' With bolmsgPut False, start errors return silently.
            If bolmsgPut = False Then Exit Function
            strErr = "VPN_DisConnect.でエラーがありました."
            strErr = strErr & vbCrLf & " " & ex.Message
            strErr = strErr & vbCrLf & "のエラーがありました."

            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            AddLog(strErr, False, True)

            Exit Function
        End Try

    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/09/06
    ' 機能   ： 保存されている認証情報を削除
    '-----------------------------------------------------------------------------------------
    Private Function ExecuteCmdkey() As eRetCode

        ' Runs cmdkey /delete for two targets, the second being the profile IP address, using one
        ' Process object started twice with new arguments.
        ExecuteCmdkey = eRetCode.failed

        Dim myP As New System.Diagnostics.Process
        Dim strErr As String = ""
        Dim strTemp As String = pGetPath2AppTemp()
        Dim strFilePath As String = ""
        Dim strArg As String = ""
        Dim strUserId As String = Me.txtUserId.Text
        Dim strTarget As String = ""
        Dim sw As IO.StreamWriter = Nothing

        Try
            myP.StartInfo.FileName = System.IO.Path.Combine(System.Environment.SystemDirectory, "cmdkey.exe")
            myP.StartInfo.UseShellExecute = False
            myP.StartInfo.RedirectStandardOutput = False
            myP.StartInfo.RedirectStandardInput = False
            myP.StartInfo.CreateNoWindow = True

            ' 以下 2019/09/18 保存されている認証情報を削除
            strArg = "/delete:" & strTarget
            If mbolAdmin = True Then AddLog(strArg, False, True)

            myP.StartInfo.Arguments = strArg
            myP.Start()


            ' 以下 2019/09/18 保存されている認証情報を削除
            strArg = "/delete:" & pinfVPNRec.IP_ADDRESS
            If mbolAdmin = True Then AddLog(strArg, False, True)

            myP.StartInfo.Arguments = strArg
            myP.Start()

            ' A short pause lets the cmdkey processes start before the caller continues.
            pSleepDoEvents(100)
            ExecuteCmdkey = eRetCode.ok

        Catch ex As Exception

            strErr = "ExecuteCmdkey.でエラーがありました."
            strErr = strErr & vbCrLf & " " & ex.Message
            strErr = strErr & vbCrLf & "のエラーがありました."

            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            AddLog(strErr, False, True)

            Exit Function
        End Try

    End Function

    '-----------------------------------------------------------------------------------------
    ' 作成   ： 2019/08/23
    ' 機能   ： リモートデスクトップの起動
    '-----------------------------------------------------------------------------------------
    Private Function OpenRemoteApp() As eRetCode

        ' Starts mstsc full screen against the IP box's address and blocks, keeping the UI
        ' responsive, until no mstsc process remains.
        OpenRemoteApp = eRetCode.failed

        Dim strErr As String = ""
        Dim strTarget As String = "mstsc"
        Dim strTitle As String = Me.txtIpAddress.Text
        Dim strExt As String = System.IO.Path.Combine(System.Environment.SystemDirectory, "mstsc.exe")
        Dim strArg As String = ""

        Try
            ' An empty IP box leaves only " /f", so mstsc opens with no server given.
            If strTitle.Length = 0 Then GoTo RUN_OPEN
            strTitle = " /v:" & strTitle
RUN_OPEN:
            strArg = strTitle & " " & "/f "

            If mbolAdmin = True Then AddLog(strExt & " " & strArg, False, True)
            pProcessWait(strExt, strArg, -1, Nothing, 0)

            ' The form drops TopMost and minimizes so it does not cover the remote session.
            Me.TopMost = False
            Me.WindowState = FormWindowState.Minimized
            ' Polls every second for any process named mstsc, so another mstsc window also keeps
            ' this loop waiting.
            While Process.GetProcessesByName(strTarget).Length <> 0
                pSleepDoEvents(1000)
            End While

            ' Brings the form back on top once every mstsc process has exited.
            Me.WindowState = FormWindowState.Normal
            Me.TopMost = True
            Me.Focus()

        Catch ex As Exception
            strErr = "OpenRemoteApp.でエラーがありました."
            strErr = strErr & vbCrLf & " " & ex.Message
            strErr = strErr & vbCrLf & "のエラーがありました."

            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            AddLog(strErr, False, True)


            Exit Function
        End Try

    End Function
End Class
