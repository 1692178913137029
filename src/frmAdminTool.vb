''' <summary>
''' Admin screen for a licensing round trip plus editing of the VPN connection profile.
''' CreateSendAdminText writes an application text to the desktop, with the computer name, the first
''' active adapter name and an encoded MAC key. CreateReleaseFile reads that text back, derives a
''' password from the MAC and writes a release file with a 14-day deadline. ChkRelease runs from
''' Shown and checks the release file in the exe folder against this machine. Only after it passes,
''' or in admin mode, are the profile fields loaded from frmRmtConn.pinfVPNRec, unlocked, and saved
''' back through cmdSave_Click.
''' </summary>
Public Class frmAdminTool
    ''' <summary>
    ''' Release file name; ChkRelease reads it from the exe folder, while CreateReleaseFile writes
    ''' it to the desktop and backs it up.
    ''' </summary>
    Private Const mFILE_RELEASE As String = "RemoteConnectAdmin.txt"
    ''' <summary>
    ''' Application file name; CreateSendAdminText writes it to the desktop, and the same desktop
    ''' path is the default input shown in txtApplyFile.
    ''' </summary>
    Private Const mFILE_SENDAPPLY As String = "申請_RemoteConnect.txt"
    Private Const mFOLDER_RELEASE_FILES As String = "ReleaseFiles"
    ''' <summary>
    ''' Separator used to split each line; the key taken from a line keeps this colon, so every key
    ''' constant below also ends with it.
    ''' </summary>
    Private Const mKEY_KUGI As String = ":"
    Private Const mKEY_MAC_KEY As String = "KEY_1:"
    Private Const mKEY_BASE_DATE As String = "KEY_2:"
    Private Const mKEY_ADAPTER As String = "Adapter Name    :"
    ''' <summary>
    ''' Key prefixes are compared exactly, padding included, so the writer and the readers must both
    ''' use these constants.
    ''' </summary>
    Private Const mKEY_SECRET As String = "SecretKey       :"
    Private Const mKEY_EMAIL As String = "E-mail Address  :"
    Private Const mKEY_COMPUTER_NAME As String = "Computer Name   :"
    Private Const mMSG_ERROR_FILE As String = "ReleaseFileError"
    Private Const mMSG_ERROR_NTP As String = "NTP server Error"
    ''' <summary>
    ''' Keys for the MAC-derived password and the encoded deadline; both writing in
    ''' CreateReleaseFile and reading in ChkRelease depend on them.
    ''' </summary>
    Private Const mKEY_RELEASE_PASSWORD As String = "Release key1 :"
    Private Const mKEY_RELEASE_DEADLINE_DATE As String = "Release key2 :"
    ''' <summary>
    ''' Set on the first Shown event so the release check and profile load run only once per form
    ''' instance.
    ''' </summary>
    Private mbolShown As Boolean = False
    ''' <summary>
    ''' Appended to the MAC before wide conversion and Base64 encoding in GetMacKey, and stripped
    ''' again after decoding in CreateReleaseFile.
    ''' </summary>
    Private Const mstrAddChar As String = "@|@|@|@" '追加文字
    ''' <summary>
    ''' Appended to the yyyyMMdd deadline before encoding, and removed after decoding in ChkRelease
    ''' so the remainder parses as a number.
    ''' </summary>
    Private Const mstrAddCharDate As String = "[|]|(|)" '期限日付に付ける追加文字

    Private Sub frmAdminTool_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '---------------------------
        'フォームを閉じる前の処理
        '---------------------------

    End Sub

    Private Sub frmAdminTool_Load(sender As Object, e As EventArgs) Handles Me.Load
        '---------------------------
        'フォームロード時処理
        '---------------------------

        Call basCommForm.pGetSaveFormSetting(basComm.eGetSave.eGet, Me, False, False, True, False, False, False, False)

        lblMessageStatus.Text = ""
        lblMessage.Visible = False
        ' Needed so the DragEnter and DragDrop handlers below are raised for the two share-folder
        ' boxes.
        txtShareUser.AllowDrop = True
        txtShareLog.AllowDrop = True
        ' Lets frmAdminTool_KeyDown see Enter before the focused text box does, which gives
        ' form-wide Enter navigation.
        Me.KeyPreview = True
        Me.TopMost = True
        Me.Height = 392

        ' Admin mode follows the visibility of PanDevAdmin; Shown uses this label to decide
        ' whether a failed release check still unlocks the editor.
        lblAdmin.Visible = PanDevAdmin.Visible


        cmdSave.Visible = False

        ' The leading space is display padding only; CreateReleaseFile trims the text before using
        ' it as a path.
        txtApplyFile.Text = " " & basFile.pAdd_PathFileNet(basFile.pGetPath2DeskTop, mFILE_SENDAPPLY)

        ' Fields start locked and stay that way unless Shown reaches the profile load.
        txtServer.ReadOnly = True
        txtKey.ReadOnly = txtServer.ReadOnly
        txtDomain.ReadOnly = txtServer.ReadOnly
        txtIP.ReadOnly = txtServer.ReadOnly
        txtShareUser.ReadOnly = txtServer.ReadOnly
        txtShareLog.ReadOnly = txtServer.ReadOnly

    End Sub

    Private Sub frmAdminTool_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        '---------------------------
        'フォーム 初回表示後の処理
        '---------------------------
        Dim bolOpenErr As Boolean = False
        Dim bolAlreadyChkRelease As Boolean = False

        ' Shown can fire again for the same instance; the flag makes the release check, and its
        ' message boxes, run only once.
        If mbolShown Then
            Exit Sub
        Else
            mbolShown = True
        End If

        ' Admin mode enlarges the form to show the admin panel and drops TopMost.
        If lblAdmin.Visible Then
            Me.TopMost = False
            Me.Height = 508
        Else

        End If

        ' Lets the form finish painting before the command buttons are disabled and the slower
        ' release and network checks start.
        Application.DoEvents()
        Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)

        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "取得中です...", 3)
        ' ChkRelease shows its own message on failure, so only the result code is used here.
        basComm.pRetVal = ChkRelease()
        If basComm.pRetVal = basComm.eRetCode.ok Then
            bolAlreadyChkRelease = True

        Else
            ' In admin mode a failed release check is ignored, and the profile is still loaded and
            ' unlocked.
            If lblAdmin.Visible Then

            Else
                ' In user mode a failed check leaves Save hidden and every field read-only,
                ' because bolOpenErr skips the block below.
                cmdSave.Visible = False
                bolOpenErr = True
            End If

        End If
        If bolOpenErr Then

        Else
            ' Reads the stored profile into frmRmtConn.pinfVPNRec; on failure the boxes keep their
            ' empty values but are still unlocked for entry.
            basComm.pRetVal = frmRmtConn.pGetSaveVPNProfile(True, True)
            If basComm.pRetVal = basComm.eRetCode.failed Then

            Else
                With frmRmtConn.pinfVPNRec
                    txtServer.Text = .VPN_SERVER.Trim
                    txtKey.Text = .VPN_KEY.Trim
                    txtDomain.Text = .DOMAIN.Trim
                    txtIP.Text = .IP_ADDRESS.Trim
                    txtShareUser.Text = .SHARE_USER.Trim
                    txtShareLog.Text = .SHARE_LOG.Trim
                End With
            End If

            cmdSave.Visible = True
            txtServer.ReadOnly = False
            txtKey.ReadOnly = txtServer.ReadOnly
            txtDomain.ReadOnly = txtServer.ReadOnly
            txtIP.ReadOnly = txtServer.ReadOnly
            txtShareUser.ReadOnly = txtServer.ReadOnly
            txtShareLog.ReadOnly = txtServer.ReadOnly

        End If
        ' Clears the progress label and re-enables the buttons on every path, including the locked
        ' user-mode path.
        Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "保存中です...", 3)
        Call basCommForm.pEnabledCommandBoutton(Me, True, False, True)

    End Sub
#Region "ボタン イベント"
    Private Sub frmAdminTool_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Shift+Enter moves focus backward and any other Enter moves it forward; Handled stops
            ' the key reaching the control.
            Dim bolForward As Boolean = (e.Modifiers <> Keys.Shift)
            SelectNextControl(Me.ActiveControl, bolForward, True, True, True)
            e.Handled = True
        End If
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        '---------------------------
        'フォームを閉じる
        '---------------------------

        Me.Close()

    End Sub
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        '---------------------------
        '構成ファイル作成
        '---------------------------
        Dim strErr As String = ""
        Dim strMsg As String = ""

        ' On a validation failure ChkForm has already shown a message and set focus, so the jump
        ' skips the UI restore; the buttons were never disabled at that point.
        basComm.pRetVal = ChkForm()
        If basComm.pRetVal = basComm.eRetCode.failed Then
            '入力チェック
            GoTo JmpFocus
        End If

        Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)

        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "保存中です...", 3)

        ' The shared record is filled from the boxes first, because pGetSaveVPNProfile with False
        ' as the first argument is called right after it.
        With frmRmtConn.pinfVPNRec
            .VPN_SERVER = txtServer.Text.Trim
            .VPN_KEY = txtKey.Text.Trim
            .DOMAIN = basComm.pIn2String(txtDomain.Text, False, "")
            .IP_ADDRESS = txtIP.Text.Trim
            .SHARE_USER = txtShareUser.Text.Trim
            .SHARE_LOG = txtShareLog.Text.Trim

        End With

        basComm.pRetVal = frmRmtConn.pGetSaveVPNProfile(False, True)
        If basComm.pRetVal = basComm.eRetCode.failed Then GoTo Jmp

        strMsg = "ツールのフォルダに構成ファイルを作成しました."
        strMsg &= vbCrLf & "RemoteConnect.prf"
        MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)

' Reached both on success and on a failed save, so the label is hidden and the buttons re-enabled
' either way.
Jmp:
        Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "保存中です...", 3)
        Call basCommForm.pEnabledCommandBoutton(Me, True, False, True)
JmpFocus:
        txtServer.Focus()

    End Sub
    Private Sub cmdCreateSendAdmin_Click(sender As Object, e As EventArgs) Handles cmdCreateSendAdmin.Click
        CreateSendAdminText()

    End Sub
    Private Sub cmdCreateReleaceFile_Click(sender As Object, e As EventArgs) Handles cmdCreateReleaceFile.Click
        CreateReleaseFile()
    End Sub
    Private Sub cmdOpenFolder_Click(sender As Object, e As EventArgs) Handles cmdOpenFolder.Click
        ' The folder is created first so opening it in Explorer works even before any release file
        ' has been backed up.
        Dim strFolder As String = basFile.pAdd_PathFileNet(basFile.pGetAppPath, mFOLDER_RELEASE_FILES)
        basFile.pCreateFolder(strFolder)
        basFile.pOpenExploer(strFolder)

    End Sub
    Private Sub txtShareUser_DragDrop(
            sender As Object,
            e As System.Windows.Forms.DragEventArgs
            ) Handles txtShareUser.DragDrop
        '--------------------------
        ' フォルダーD&D
        '--------------------------
        Dim strFilePath As String = ""
        Dim strMsg As String = "ファイルは対象外です."

        ' Only file-drop data is handled; anything else is ignored without a message.
        If e.Data.GetDataPresent(DataFormats.FileDrop) = False Then Exit Sub
        Dim dropName() As String = e.Data.GetData(DataFormats.FileDrop)

        ' Only the first dropped path is used; existing files are rejected, so in practice a
        ' folder path is what gets accepted.
        If dropName.Length > 0 Then strFilePath = dropName(0)
        If IO.File.Exists(strFilePath) Then
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' The box is rewritten only when the dropped path differs from its current normalised
        ' text.
        If strFilePath = basComm.pIn2String(txtShareUser.Text, False, "") Then
        Else
            txtShareUser.Text = strFilePath
        End If

    End Sub
    Private Sub txtShareUser_DragEnter(
            sender As Object,
            e As System.Windows.Forms.DragEventArgs
            ) Handles txtShareUser.DragEnter
        '--------------------------
        ' フォルダーD&D
        '--------------------------
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'ドラッグされたデータ形式を調べ、ファイルのときはコピーとする
            e.Effect = DragDropEffects.Copy
        Else
            'ファイル以外は受け付けない
            e.Effect = DragDropEffects.None
        End If

    End Sub
    Private Sub txtShareLog_DragDrop(
            sender As Object,
            e As System.Windows.Forms.DragEventArgs
            ) Handles txtShareLog.DragDrop
        '--------------------------
        ' フォルダーD&D
        '--------------------------
        Dim strFilePath As String = ""
        Dim strMsg As String = "ファイルは対象外です."

        If e.Data.GetDataPresent(DataFormats.FileDrop) = False Then Exit Sub
        Dim dropName() As String = e.Data.GetData(DataFormats.FileDrop)

        If dropName.Length > 0 Then strFilePath = dropName(0)
        If IO.File.Exists(strFilePath) Then
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If strFilePath = basComm.pIn2String(txtShareLog.Text, False, "") Then
        Else
            txtShareLog.Text = strFilePath
        End If

    End Sub
    Private Sub txtShareLog_DragEnter(
            sender As Object,
            e As System.Windows.Forms.DragEventArgs
            ) Handles txtShareLog.DragEnter
        '--------------------------
        ' フォルダーD&D
        '--------------------------
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'ドラッグされたデータ形式を調べ、ファイルのときはコピーとする
            e.Effect = DragDropEffects.Copy
        Else
            'ファイル以外は受け付けない
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub Text_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtServer.KeyPress, txtKey.KeyPress, txtIP.KeyPress, txtDomain.KeyPress, txtShareUser.KeyPress, txtShareLog.KeyPress
        ' Swallowing CR and Escape keeps these single-line boxes from reacting to those keys.
        If e.KeyChar = vbCr OrElse e.KeyChar = ChrW(Keys.Escape) Then
            e.Handled = True
        End If
    End Sub

    Private Sub Text_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServer.GotFocus, txtKey.GotFocus, txtIP.GotFocus, txtDomain.GotFocus, txtShareUser.GotFocus, txtShareLog.GotFocus
        ' ActiveControl is used rather than sender, so this relies on the focused control being
        ' the text box that raised GotFocus.
        Dim txt As TextBox = DirectCast(ActiveControl, TextBox)
        ' IME is switched off because every field holds ASCII-style entries such as hosts, keys,
        ' IPs and UNC paths.
        txt.ImeMode = System.Windows.Forms.ImeMode.Off
        If txt.Text.Length = 0 Then
        Else
            txt.SelectAll()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Checks the fields in a fixed order and stops at the first problem, focusing that box;
    ''' returns failed after showing the message.
    ''' </summary>
    Private Function ChkForm() As basComm.eRetCode
        '-----------------------------
        'フォーム入力内容チェック
        '-----------------------------
        ChkForm = basComm.eRetCode.ok
        Dim strMsg As String = ""

        Try
            If txtServer.Text.Trim.Length = 0 Then
                strMsg = "サーバー名またはアドレスが未設定です."
                txtServer.Focus()

            ElseIf txtKey.Text.Trim.Length = 0 Then
                strMsg = "事前共有キーが未設定です."
                txtKey.Focus()

            ElseIf txtDomain.Text.Trim.Length = 0 Then
                strMsg = "ドメインが未設定です."
                txtDomain.Focus()

            ElseIf txtIP.Text.Trim.Length = 0 Then
                strMsg = "IPアドレスが未設定です."
                txtIP.Focus()

            ElseIf basComm.pIsIpAddress(txtIP.Text.Trim) = basComm.eRetCode.failed Then
                strMsg = "IPアドレスが正しくありません."
                txtIP.Focus()

            ElseIf txtShareUser.Text.Trim.Length = 0 Then
                strMsg = "ユーザー接続ファイル保存の"
                strMsg &= vbCrLf & "共有フォルダが未設定です."
                txtShareUser.Focus()


            ElseIf txtShareLog.Text.Trim.Length = 0 Then
                strMsg = "ログ保存の"
                strMsg &= vbCrLf & "共有フォルダが未設定です."
                txtShareLog.Focus()

            ElseIf txtShareUser.Text.Trim.ToLower = txtShareLog.Text.Trim.ToLower Then
                strMsg = "保存先は同じにすることはできません."
                txtShareUser.Focus()
            ElseIf (txtShareUser.Text.Trim & "\").IndexOf("\\" & txtIP.Text.Trim & "\") = -1 Then
                strMsg = "ユーザー接続ファイル保存の"
                strMsg &= vbCrLf & "共有フォルダがにファイルサーバーのIPが含まれていません."
                txtShareUser.Focus()
            ElseIf (txtShareLog.Text.Trim & "\").IndexOf("\\" & txtIP.Text.Trim & "\") = -1 Then
                strMsg = "ログ保存の"
                strMsg &= vbCrLf & "共有フォルダがにファイルサーバーのIPが含まれていません."
                txtShareLog.Focus()
            End If

            ' An empty message means every check passed, so the ok set at the top is returned.
            If strMsg.Length = 0 Then
            Else
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ChkForm = basComm.eRetCode.failed
            End If
        Catch ex As Exception
            strMsg = "ChkForm.でエラーがありました."
            strMsg &= vbCrLf & " " & ex.Message
            strMsg &= vbCrLf & "のエラーがありました."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ChkForm = basComm.eRetCode.failed
        Finally
        End Try


    End Function
    ''' <summary>
    ''' Validates the release file in the exe folder against this machine: exactly four recognised
    ''' keys, matching computer name, unexpired deadline, and a password equal to the one recomputed
    ''' from the named adapter's current MAC; returns failed after showing the first reason found.
    ''' </summary>
    Private Function ChkRelease() As basComm.eRetCode
        '-----------------------------
        'リリース内容チェック
        '-----------------------------
        ChkRelease = basComm.eRetCode.ok
        Dim strFolder As String = basFile.pGetPath2Exe()
        Dim strFileRelease As String = basFile.pAdd_PathFileNet(strFolder, mFILE_RELEASE)
        Dim strReason As String = ""
        Dim strReason2 As String = ""
        Dim strLine As String = ""
        Dim strKey As String = ""
        Dim strVal As String = ""
        Dim intPos As Integer = 0
        Dim strCNAME As String = ""
        Dim strADAPTERNAME As String = ""
        Dim strSECRETKEY As String = ""
        Dim strMACAddr As String = ""
        Dim strMACAddrWork As String = ""
        Dim strRELEASE_KEY As String = ""
        Dim strRELEASE_DATE As String = ""
        Dim strBase64ReleaseDate As String = ""
        ' Today's date comes from pNTPTime as a yyyyMMdd number, so it can be compared numerically
        ' with the decoded deadline.
        Dim strCurToDate As Long = basComm.pIn2Number(basComm.pNTPTime.ToString("yyyyMMdd"))
        Dim intCount = 0
        Dim bolOverDate As Boolean = False
        Dim bolAlredy As Boolean = False
        ' Save stays hidden until Shown explicitly shows it after a successful check or in admin
        ' mode.
        cmdSave.Visible = False
        Try
            ' A missing release file creates a new application text on the desktop and sets
            ' bolAlredy, so the content checks below are skipped and only the missing-file reason
            ' is shown.
            basComm.pRetVal = basFile.pChk_File(strFileRelease)
            If basComm.pRetVal = basComm.eRetCode.failed Then
                strReason = "リリースファイルが存在しません."
                strReason &= vbCrLf & " " & mFILE_RELEASE
                strReason &= vbCrLf & "リリースファイルの申請が必要です."
                strReason &= vbCrLf & "手続き方法はデスクトップに作成しました."
                bolAlredy = True
                Call CreateSendAdminText()
            Else


                Dim objReader As New IO.StreamReader(strFileRelease,
                                                     System.Text.Encoding.GetEncoding("Shift-JIS"))
                ' In VB, comparing Nothing with "" gives True, so the final Nothing from ReadLine
                ' takes the empty branch before the loop ends.
                Do
                    strLine = objReader.ReadLine()
                    If strLine = "" Then
                    Else
                        ' The key is everything up to and including the first colon; the value is
                        ' the rest of the line and may itself contain colons.
                        intPos = InStr(strLine, mKEY_KUGI) 'キーの位置
                        If intPos > 0 Then
                            strKey = Mid(strLine, 1, intPos) 'キーの位置
                            strVal = Mid(strLine, 1 + +intPos)  '値
                            Select Case strKey
                                Case mKEY_RELEASE_PASSWORD
                                    strRELEASE_KEY = strVal
                                    ' Each recognised key adds one, so a repeated key pushes the
                                    ' count past four and the file is rejected below.
                                    intCount += 1
                                Case mKEY_RELEASE_DEADLINE_DATE
                                    strRELEASE_DATE = strVal

                                    ' Reverses the encoding in CreateReleaseFile: Base64 decode,
                                    ' convert wide characters back to narrow, then strip
                                    ' mstrAddCharDate to leave yyyyMMdd digits.
                                    strBase64ReleaseDate = basComm.pBase64Decord(strRELEASE_DATE, "UTF-8")
                                    strBase64ReleaseDate = StrConv(strBase64ReleaseDate, VbStrConv.Narrow).Replace(mstrAddCharDate, "")
                                    ' A value that does not parse to a non-zero number is treated
                                    ' as an altered file, and the date box shows mMSG_ERROR_FILE.
                                    If basComm.pIn2Number(strBase64ReleaseDate) = 0 Then
                                        txtYMDRelease.Text = mMSG_ERROR_FILE
                                        bolOverDate = True
                                        strReason2 = "リリースファイルが無効です."
                                        strReason2 &= vbCrLf & "変更されたようです."
                                    ElseIf strCurToDate = 19900101 Then
                                        txtYMDRelease.Text = mMSG_ERROR_NTP
                                        bolOverDate = True
                                        strReason2 = "NTPサーバーから日付取得に失敗しました."

                                    ElseIf strCurToDate > basComm.pIn2Number(strBase64ReleaseDate) Then
                                        txtYMDRelease.Text = strBase64ReleaseDate
                                        bolOverDate = True
                                        strReason2 = "利用期間が超過しています"
                                        strReason2 &= vbCrLf & "再度、リリース申請をしてください."
                                    Else
                                        txtYMDRelease.Text = strBase64ReleaseDate
                                    End If
                                    ' Any date problem marks the box red, whichever of the three
                                    ' branches set it.
                                    If bolOverDate Then
                                        txtYMDRelease.BackColor = Color.Red
                                        txtYMDRelease.ForeColor = Color.White
                                    End If
                                    intCount += 1
                                Case mKEY_ADAPTER
                                    strADAPTERNAME = strVal
                                    intCount += 1
                                Case mKEY_COMPUTER_NAME
                                    strCNAME = strVal
                                    intCount += 1

                            End Select
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()

                ' Without an adapter name no password is computed, so strMACAddrWork stays empty
                ' and the password comparison below fails.
                If strADAPTERNAME.Length = 0 Then

                Else
                    basComm.pRetVal = GetAdpterToPassword(strADAPTERNAME, strMACAddrWork)
                End If
            End If
            If bolAlredy Then

            Else


                ' The checks run in priority order and only the first failing one sets the reason;
                ' a date problem reuses the message prepared while parsing.
                If intCount <> 4 Then

                    strReason = "リリースファイルが正しくありません."
                    strReason &= "再度、リリース申請をしてください."
                ElseIf strCNAME <> basComm.pGetComputerName() Then

                    strReason = "リリースファイルは別のコンピュータ用に作成されています."
                    strReason &= vbCrLf & "またはコンピュータ名が変更されています."

                ElseIf bolOverDate Then
                    strReason = strReason2

                ElseIf strMACAddrWork <> strRELEASE_KEY Then

                    strReason = "リリースファイルは別のコンピュータ用に作成されています."
                    strReason &= vbCrLf & "または"
                    strReason &= vbCrLf & "申請したときとカレントのネットワークアダプタに相違があります."
                    strReason &= vbCrLf & "申請時のアダプタは、" & strADAPTERNAME & " です."
                End If

            End If

            If strReason.Length > 0 Then

                MessageBox.Show(Me, strReason, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return basComm.eRetCode.failed

            Else
                Return basComm.eRetCode.ok

            End If
        Catch ex As Exception
            strReason = "ChkRelease.でエラーがありました."
            strReason &= vbCrLf & " " & ex.Message
            strReason &= vbCrLf & "のエラーがありました."
            MessageBox.Show(Me, strReason, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ChkRelease = basComm.eRetCode.failed
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Reads the application file, requires four non-empty recognised keys, and decodes the MAC. It
    ''' then overwrites the release file on the desktop with the derived password and encoded
    ''' deadline, and copies it to a timestamped backup in the app folder.
    ''' </summary>
    Private Sub CreateReleaseFile()
        '--------------------------------
        '申請ファイル読込んで、リリースファイル作成
        '--------------------------------
        Dim strFileApply As String = txtApplyFile.Text.Trim
        Dim strFileRelease As String = basFile.pAdd_PathFileNet(basFile.pGetPath2DeskTop, mFILE_RELEASE)
        Dim strFolder As String = basFile.pAdd_PathFileNet(basFile.pGetAppPath, mFOLDER_RELEASE_FILES)
        ' The backup name is prefixed with a yyyyMMddHHmmss timestamp, so repeated runs keep
        ' separate copies.
        Dim strFileReleaseBackup = basFile.pAdd_PathFileNet(strFolder, Now.ToString("yyyyMMddHHmmss") & "_" & mFILE_RELEASE)
        Dim strReason As String = ""
        Dim strLine As String = ""
        Dim intPos As Integer = 0
        Dim strKey As String = ""
        Dim strVal As String = ""
        Dim strADAPTERNAME As String = ""
        Dim strEMail As String = ""
        Dim strMACAddr As String = ""
        Dim strMACPassword As String = ""
        Dim strSECRETKEY As String = ""
        Dim strCNAME As String = ""
        Dim strBase64Encord As String = ""
        ' An empty or unparseable base date falls back to Now; the deadline is always counted from
        ' this base.
        Dim strBaseYMD As String = txtBaseYMD.Text.Trim
        Dim privDateBase As Date = Now
        If strBaseYMD.Length = 0 Then
            privDateBase = Now
        Else
            If IsDate(strBaseYMD) = True Then
                privDateBase = CDate(strBaseYMD)
            Else
                privDateBase = Now
            End If
        End If

        ' The deadline is 14 days after the base, so a base of day D gives an expiry of D+14,
        ' which ChkRelease still accepts on that day.
        Dim privDeadlineDate As Date = DateAdd(DateInterval.Day, 14, privDateBase)

        ' Encoded the same way ChkRelease decodes it: yyyyMMdd plus mstrAddCharDate, converted to
        ' wide characters, then Base64 over UTF-8.
        Dim strBase64EncordRelease As String = basComm.pBase64Encord(StrConv(privDeadlineDate.ToString("yyyyMMdd") & mstrAddCharDate, VbStrConv.Wide), "UTF-8")
        Dim intCount = 0

        Try

            Call basFile.pCreateFolder(strFolder)

            basComm.pRetVal = basFile.pChk_File(strFileApply)

            If basComm.pRetVal = basComm.eRetCode.failed Then
                strReason = "申請ファイルが存在しません."
                strReason &= " デスクトップに、下記が必要"
                strReason &= " " & basFile.pGetFilePathName2FileNameNet(strFileApply)
                MessageBox.Show(Me, strReason, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else


                Dim objReader As New IO.StreamReader(strFileApply,
                                                     System.Text.Encoding.GetEncoding("Shift-JIS"))

                Do
                    strLine = objReader.ReadLine()
                    If strLine = "" Then
                    Else
                        intPos = InStr(strLine, mKEY_KUGI) 'キーの位置
                        If intPos > 0 Then
                            strKey = Mid(strLine, 1, intPos) 'キーの位置
                            strVal = Mid(strLine, 1 + +intPos)  '値
                            ' Keys with empty values are skipped and not counted, so a blank field
                            ' in the application makes the count fall short of four.
                            If strVal.Length = 0 Then
                            Else
                                Select Case strKey
                                    Case mKEY_ADAPTER
                                        strADAPTERNAME = strVal
                                        intCount += 1
                                    Case mKEY_SECRET
                                        strSECRETKEY = strVal
                                        intCount += 1
                                    Case mKEY_EMAIL
                                        strEMail = strVal
                                        intCount += 1
                                    Case mKEY_COMPUTER_NAME
                                        strCNAME = strVal
                                        intCount += 1

                                End Select
                            End If
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()

                ' The e-mail line counts as filled even when it still holds the placeholder text
                ' written by CreateSendAdminText.
                If intCount <> 4 Then
                    strReason = "申請ファイルが正しくありません."
                    MessageBox.Show(Me, strReason, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' Undoes GetMacKey's encoding to recover the plain MAC hex string shown in
                    ' txtMACAddr.
                    strMACAddr = basComm.pBase64Decord(strSECRETKEY, "UTF-8")
                    strMACAddr = StrConv(strMACAddr, VbStrConv.Narrow).Replace(mstrAddChar, "")
                    txtAdapterName.Text = " " & strADAPTERNAME
                    txtMACAddr.Text = " " & strMACAddr
                    txtMailAddress.Text = " " & strEMail
                    Application.DoEvents()

                    ' Uses the same derivation as GetAdpterToPassword, so ChkRelease on the
                    ' applicant's machine reproduces this exact string.
                    strMACPassword = CreateMacAddrPassword(strMACAddr)
                    '書き込み

                    Dim objWriter As New IO.StreamWriter(strFileRelease, False,
                                                         System.Text.Encoding.GetEncoding("Shift-JIS"))


                    objWriter.WriteLine("#+++#++++#++++#++++#++++#++++#++++#++++#++++#++++#++++#++++#")
                    objWriter.WriteLine("# Application   : RemoteConnect")
                    objWriter.WriteLine("# Version       : " & basComm.pGetAppVersion(True))
                    objWriter.WriteLine("# Create Date   : " & Now.ToString("yyyy/MM/dd HH:mm:ss"))
                    objWriter.WriteLine("#+++#++++#++++#++++#++++#++++#++++#++++#++++#++++#++++#++++#")
                    objWriter.WriteLine("")
                    objWriter.WriteLine("Mail Addr  : " & strEMail)
                    ' Only lines built from the key constants are parsed by ChkRelease; the mail
                    ' and comment lines are ignored there.
                    objWriter.WriteLine(mKEY_COMPUTER_NAME & strCNAME)
                    objWriter.WriteLine(mKEY_ADAPTER & strADAPTERNAME)
                    objWriter.WriteLine("")
                    objWriter.WriteLine(mKEY_RELEASE_PASSWORD & strMACPassword)
                    objWriter.WriteLine(mKEY_RELEASE_DEADLINE_DATE & strBase64EncordRelease)
                    objWriter.WriteLine("")
                    objWriter.WriteLine("#このファイルを、RemoteConnect.exeと同じフォルダに入れてください.")
                    objWriter.WriteLine("#このファイルには、解除キーが含まれています.")
                    objWriter.WriteLine("#変更をしないでください.")
                    objWriter.WriteLine("#この解除キーは." & strCNAME & " 用です.")

                    objWriter.Close()
                    ' The backup is copied only after the writer is closed, so it holds the
                    ' complete file.
                    Call basFile.pFileCopy(strFileRelease, strFileReleaseBackup)

                    strReason = "所定のファイルを作成しました."
                    strReason &= vbCrLf & "メールで案内してください."
                    MessageBox.Show(Me, strReason, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End If
            End If
        Catch ex As Exception
            strReason = "CreateReleaseFile.でエラーがありました."
            strReason &= vbCrLf & " " & ex.Message
            strReason &= vbCrLf & "のエラーがありました."
            MessageBox.Show(Me, strReason, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
        End Try


    End Sub
    ''' <summary>
    ''' Derives the release password from a MAC string: lowercase it, take the first four characters
    ''' and four characters near the end, join them as tail@head, convert to wide and Base64-encode.
    ''' For "001A2B3C4D5E" (length 12), head is "001a" and Mid from 8 gives tail "c4d5", so
    ''' "c4d5@001a" is encoded. Returns "" after showing a message if anything throws.
    ''' </summary>
    Private Function CreateMacAddrPassword(strMac As String) As String
        Dim strRet As String = ""
        Dim intLen As Integer = 0
        Dim strErr As String = ""
        Dim strHEAD As String = ""
        Dim strTAIL As String = ""
        Try
            strMac = strMac.Trim.ToLower
            intLen = Len(strMac)
            strHEAD = Mid(strMac, 1, 4)
            strTAIL = Mid(strMac, intLen - 4, 4)

            strRet = basComm.pBase64Encord((StrConv(strTAIL & "@" & strHEAD, VbStrConv.Wide)), "UTF-8")

        Catch ex As Exception
            strErr = "CreateMacAddrPassword.でエラーがありました."
            strErr &= vbCrLf & " " & ex.Message
            strErr &= vbCrLf & "のエラーがありました."
            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
        End Try
        Return strRet

    End Function
    ''' <summary>
    ''' Writes the application text to the desktop, overwriting any earlier copy, using the key
    ''' constants that CreateReleaseFile reads back. The computer name, adapter name and encoded MAC
    ''' come from this machine.
    ''' </summary>
    Private Sub CreateSendAdminText()
        '--------------------------------
        '申請書作成
        '--------------------------------
        Dim strFolderDesktop = basFile.pGetPath2DeskTop
        Dim strFileName As String = mFILE_SENDAPPLY
        Dim strErr As String = ""
        Dim strMacKey As String = ""
        Dim strAdapterName As String = ""
        Try


            ' The return code is not checked; if no interface is up, the adapter and secret lines
            ' are written with empty values, and CreateReleaseFile will not count them.
            basComm.pRetVal = GetMacKey(strMacKey, strAdapterName)
            strFileName = basFile.pAdd_PathFileNet(strFolderDesktop, strFileName)


            Dim objWriter As New IO.StreamWriter(strFileName,
                                                 False, System.Text.Encoding.GetEncoding("Shift-JIS"))


            objWriter.WriteLine("####+####+####+####+####+####+####+####+####+####+####+####+")
            objWriter.WriteLine("# Application   : RemoteConnect")
            objWriter.WriteLine("# Version       : " & basComm.pGetAppVersion(True))
            objWriter.WriteLine("# Create Date   : " & Now.ToString("yyyy/MM/dd HH:mm:ss"))
            objWriter.WriteLine("####+####+####+####+####+####+####+####+####+####+####+####+")
            objWriter.WriteLine("")
            objWriter.WriteLine("# 本ファイルに必要事項を記入のうえ、下記にメールしてください.")
            objWriter.WriteLine("# SecretKey       : は、MACアドレスから作成しています.")
            objWriter.WriteLine("# ネットワーク接続している必要があります.")
            objWriter.WriteLine("")
            objWriter.WriteLine("Mail to         : solvonia@gmail.com")
            objWriter.WriteLine("")
            objWriter.WriteLine("1).本ファイルをメールで送る.")
            objWriter.WriteLine("2).solvoniaから[RemoteConnectAdmin.txt]が送付されます.")
            objWriter.WriteLine("3).[RemoteConnectAdmin.txt]をツールと同じフォルダに格納する.")

            objWriter.WriteLine(" ⇒　申請から1週間以内で送付します.")
            ' The profile name in the instructions comes from txtProfile at the time of writing.
            objWriter.WriteLine("4).ツールを起動し、[" & txtProfile.Text.Trim & "]を作成する.")
            objWriter.WriteLine("5).ツール本体と[" & txtProfile.Text.Trim & "]をUSBメモリに複写する.")
            objWriter.WriteLine(" ⇒  本ツールは、USBメモリのみ起動できるようにしてあります.")
            objWriter.WriteLine(" ⇒  ハードディスクからは起動できないようになっています.")
            objWriter.WriteLine("")


            objWriter.WriteLine(mKEY_COMPUTER_NAME & basComm.pGetComputerName())
            objWriter.WriteLine(mKEY_ADAPTER & strAdapterName)
            objWriter.WriteLine(mKEY_SECRET & strMacKey)
            objWriter.WriteLine("")
            objWriter.WriteLine("E-mail Address  :<記入してください>")
            objWriter.WriteLine("")
            objWriter.WriteLine("# 下記は任意です. ")
            objWriter.WriteLine("会社名          : <記入してください>")
            objWriter.WriteLine("部門名          : <記入してください>")
            objWriter.WriteLine("氏名            : <記入してください>")
            objWriter.WriteLine("")
            objWriter.Close()

        Catch ex As Exception
            strErr = "CreateSendAdminText.でエラーがありました."
            strErr &= vbCrLf & " " & ex.Message
            strErr &= vbCrLf & "のエラーがありました."
            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Picks the first interface whose status is Up and returns its name plus its MAC, with
    ''' mstrAddChar appended, converted to wide and Base64-encoded; both outputs stay "" when none
    ''' is up.
    ''' </summary>
    Private Function GetMacKey(ByRef rMACKey As String, ByRef rAdpterName As String) As basComm.eRetCode
        GetMacKey = basComm.eRetCode.failed

        Dim interfaces As System.Net.NetworkInformation.NetworkInterface() =
            System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        Dim strErr As String = ""
        rMACKey = ""
        rAdpterName = ""

        Try
            ' Interfaces are taken in the order GetAllNetworkInterfaces returns them, and the
            ' first Up one wins, so that adapter's name is what ChkRelease later searches for.
            For Each netif As System.Net.NetworkInformation.NetworkInterface In interfaces
                If netif.OperationalStatus =
                    System.Net.NetworkInformation.OperationalStatus.Up Then
                Else
                    Continue For
                End If
                rAdpterName = netif.Name.ToString
                Dim pa As System.Net.NetworkInformation.PhysicalAddress = netif.GetPhysicalAddress()
                ' PhysicalAddress.ToString yields the hex digits without separators, which is the
                ' form CreateMacAddrPassword slices.
                rMACKey = pa.ToString
                rMACKey = basComm.pBase64Encord(StrConv(rMACKey & mstrAddChar, VbStrConv.Wide), "UTF-8")
                Exit For

            Next netif

        Catch ex As Exception
            strErr = "GetMacKey.でエラーがありました."
            strErr &= vbCrLf & " " & ex.Message
            strErr &= vbCrLf & "のエラーがありました."
            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Finds the Up interface whose name equals the recorded adapter name and derives the password
    ''' from its current MAC. rMACPassword stays "" when no such interface is up.
    ''' </summary>
    Private Function GetAdpterToPassword(AdpterName As String, ByRef rMACPassword As String) As basComm.eRetCode
        '----------------
        'AdapterNameを検査して、一致すればrMACPasswordを取得
        '----------------
        GetAdpterToPassword = basComm.eRetCode.failed

        Dim interfaces As System.Net.NetworkInformation.NetworkInterface() =
            System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        Dim strErr As String = ""
        Dim strMacKey As String = ""
        rMACPassword = ""

        Try
            For Each netif As System.Net.NetworkInformation.NetworkInterface In interfaces
                If netif.OperationalStatus =
                        System.Net.NetworkInformation.OperationalStatus.Up Then
                Else
                    Continue For
                End If
                ' The name comparison is exact and case-sensitive, so a renamed adapter no longer
                ' matches and ChkRelease reports a mismatch.
                If AdpterName = netif.Name.ToString Then
                    Dim pa As System.Net.NetworkInformation.PhysicalAddress = netif.GetPhysicalAddress()
                    strMacKey = pa.ToString
                    rMACPassword = CreateMacAddrPassword(strMacKey)
                    Exit For
                End If

            Next netif

        Catch ex As Exception
            strErr = "GetAdpterMacKey.でエラーがありました."
            strErr &= vbCrLf & " " & ex.Message
            strErr &= vbCrLf & "のエラーがありました."
            MessageBox.Show(Me, strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
        End Try

    End Function

End Class
