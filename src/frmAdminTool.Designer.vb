<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAdminTool
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdminTool))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.txtVPNType = New System.Windows.Forms.TextBox()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.txtSignInType = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtDomain = New System.Windows.Forms.TextBox()
        Me.txtShareUser = New System.Windows.Forms.TextBox()
        Me.txtShareLog = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PanDevAdmin = New System.Windows.Forms.Panel()
        Me.txtBaseYMD = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmdOpenFolder = New System.Windows.Forms.Button()
        Me.txtMailAddress = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtMACAddr = New System.Windows.Forms.TextBox()
        Me.txtAdapterName = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtApplyFile = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cmdCreateReleaceFile = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.objToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCreateSendAdmin = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtProfile = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.objStatus = New System.Windows.Forms.StatusStrip()
        Me.lblMessageStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtYMDRelease = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblAdmin = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtIP = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PanDevAdmin.SuspendLayout()
        Me.objStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Green
        Me.Label1.Location = New System.Drawing.Point(11, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(149, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "サーバー名またはアドレス"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(113, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "VPN種類"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Green
        Me.Label3.Location = New System.Drawing.Point(83, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "事前共有キー"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(35, 107)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 12)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "サインイン情報の種類"
        '
        'txtServer
        '
        Me.txtServer.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtServer.Location = New System.Drawing.Point(163, 37)
        Me.txtServer.MaxLength = 100
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(255, 19)
        Me.txtServer.TabIndex = 10
        '
        'txtVPNType
        '
        Me.txtVPNType.BackColor = System.Drawing.Color.Navy
        Me.txtVPNType.ForeColor = System.Drawing.Color.White
        Me.txtVPNType.Location = New System.Drawing.Point(163, 60)
        Me.txtVPNType.Name = "txtVPNType"
        Me.txtVPNType.ReadOnly = True
        Me.txtVPNType.Size = New System.Drawing.Size(255, 19)
        Me.txtVPNType.TabIndex = 11
        Me.txtVPNType.TabStop = False
        Me.txtVPNType.Text = " 事前共有キーを使った L2TP/IPSec"
        '
        'txtKey
        '
        Me.txtKey.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtKey.Location = New System.Drawing.Point(163, 82)
        Me.txtKey.MaxLength = 100
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(255, 19)
        Me.txtKey.TabIndex = 12
        '
        'txtSignInType
        '
        Me.txtSignInType.BackColor = System.Drawing.Color.Navy
        Me.txtSignInType.ForeColor = System.Drawing.Color.White
        Me.txtSignInType.Location = New System.Drawing.Point(163, 104)
        Me.txtSignInType.Name = "txtSignInType"
        Me.txtSignInType.ReadOnly = True
        Me.txtSignInType.Size = New System.Drawing.Size(255, 19)
        Me.txtSignInType.TabIndex = 13
        Me.txtSignInType.TabStop = False
        Me.txtSignInType.Text = " ユーザー名とパスワード"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Green
        Me.Label5.Location = New System.Drawing.Point(95, 179)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "ドメイン名"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Green
        Me.Label6.Location = New System.Drawing.Point(8, 225)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(263, 12)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "ユーザー接続ファイル格納・共有フォルダ名 ※"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Green
        Me.Label7.Location = New System.Drawing.Point(8, 262)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(167, 12)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "ログ保存・共有フォルダ名 ※"
        '
        'txtDomain
        '
        Me.txtDomain.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtDomain.Location = New System.Drawing.Point(163, 176)
        Me.txtDomain.MaxLength = 50
        Me.txtDomain.Name = "txtDomain"
        Me.txtDomain.Size = New System.Drawing.Size(114, 19)
        Me.txtDomain.TabIndex = 15
        '
        'txtShareUser
        '
        Me.txtShareUser.AllowDrop = True
        Me.txtShareUser.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtShareUser.Location = New System.Drawing.Point(163, 240)
        Me.txtShareUser.MaxLength = 100
        Me.txtShareUser.Name = "txtShareUser"
        Me.txtShareUser.Size = New System.Drawing.Size(383, 19)
        Me.txtShareUser.TabIndex = 17
        '
        'txtShareLog
        '
        Me.txtShareLog.AllowDrop = True
        Me.txtShareLog.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtShareLog.Location = New System.Drawing.Point(163, 276)
        Me.txtShareLog.MaxLength = 100
        Me.txtShareLog.Name = "txtShareLog"
        Me.txtShareLog.Size = New System.Drawing.Size(383, 19)
        Me.txtShareLog.TabIndex = 18
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(137, 298)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(389, 12)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "※　共有フォルダは、利用するユーザーにフルアクセス権の付与が必要" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'PanDevAdmin
        '
        Me.PanDevAdmin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PanDevAdmin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanDevAdmin.Controls.Add(Me.txtBaseYMD)
        Me.PanDevAdmin.Controls.Add(Me.Label18)
        Me.PanDevAdmin.Controls.Add(Me.cmdOpenFolder)
        Me.PanDevAdmin.Controls.Add(Me.txtMailAddress)
        Me.PanDevAdmin.Controls.Add(Me.Label17)
        Me.PanDevAdmin.Controls.Add(Me.txtMACAddr)
        Me.PanDevAdmin.Controls.Add(Me.txtAdapterName)
        Me.PanDevAdmin.Controls.Add(Me.Label16)
        Me.PanDevAdmin.Controls.Add(Me.Label15)
        Me.PanDevAdmin.Controls.Add(Me.txtApplyFile)
        Me.PanDevAdmin.Controls.Add(Me.Label14)
        Me.PanDevAdmin.Controls.Add(Me.cmdCreateReleaceFile)
        Me.PanDevAdmin.Location = New System.Drawing.Point(5, 331)
        Me.PanDevAdmin.Name = "PanDevAdmin"
        Me.PanDevAdmin.Size = New System.Drawing.Size(555, 112)
        Me.PanDevAdmin.TabIndex = 20
        '
        'txtBaseYMD
        '
        Me.txtBaseYMD.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtBaseYMD.Location = New System.Drawing.Point(356, 20)
        Me.txtBaseYMD.MaxLength = 10
        Me.txtBaseYMD.Name = "txtBaseYMD"
        Me.txtBaseYMD.Size = New System.Drawing.Size(114, 19)
        Me.txtBaseYMD.TabIndex = 112
        Me.txtBaseYMD.TabStop = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.Location = New System.Drawing.Point(349, 6)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(41, 12)
        Me.Label18.TabIndex = 111
        Me.Label18.Text = "基準日"
        '
        'cmdOpenFolder
        '
        Me.cmdOpenFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdOpenFolder.Location = New System.Drawing.Point(482, 74)
        Me.cmdOpenFolder.Name = "cmdOpenFolder"
        Me.cmdOpenFolder.Size = New System.Drawing.Size(63, 31)
        Me.cmdOpenFolder.TabIndex = 110
        Me.cmdOpenFolder.TabStop = False
        Me.cmdOpenFolder.Text = "開く"
        Me.objToolTip.SetToolTip(Me.cmdOpenFolder, "リリースファイルの保存フォルダ")
        Me.cmdOpenFolder.UseVisualStyleBackColor = False
        '
        'txtMailAddress
        '
        Me.txtMailAddress.BackColor = System.Drawing.Color.Navy
        Me.txtMailAddress.ForeColor = System.Drawing.Color.White
        Me.txtMailAddress.Location = New System.Drawing.Point(79, 86)
        Me.txtMailAddress.Name = "txtMailAddress"
        Me.txtMailAddress.ReadOnly = True
        Me.txtMailAddress.Size = New System.Drawing.Size(200, 19)
        Me.txtMailAddress.TabIndex = 109
        Me.txtMailAddress.TabStop = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.Location = New System.Drawing.Point(6, 89)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(59, 12)
        Me.Label17.TabIndex = 108
        Me.Label17.Text = "Mail Addr"
        '
        'txtMACAddr
        '
        Me.txtMACAddr.BackColor = System.Drawing.Color.Navy
        Me.txtMACAddr.ForeColor = System.Drawing.Color.White
        Me.txtMACAddr.Location = New System.Drawing.Point(79, 65)
        Me.txtMACAddr.Name = "txtMACAddr"
        Me.txtMACAddr.ReadOnly = True
        Me.txtMACAddr.Size = New System.Drawing.Size(200, 19)
        Me.txtMACAddr.TabIndex = 107
        Me.txtMACAddr.TabStop = False
        '
        'txtAdapterName
        '
        Me.txtAdapterName.BackColor = System.Drawing.Color.Navy
        Me.txtAdapterName.ForeColor = System.Drawing.Color.White
        Me.txtAdapterName.Location = New System.Drawing.Point(79, 44)
        Me.txtAdapterName.Name = "txtAdapterName"
        Me.txtAdapterName.ReadOnly = True
        Me.txtAdapterName.Size = New System.Drawing.Size(200, 19)
        Me.txtAdapterName.TabIndex = 106
        Me.txtAdapterName.TabStop = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(6, 68)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 12)
        Me.Label16.TabIndex = 105
        Me.Label16.Text = "MAC Addr"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(5, 47)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(65, 12)
        Me.Label15.TabIndex = 104
        Me.Label15.Text = "アダプタ名"
        '
        'txtApplyFile
        '
        Me.txtApplyFile.BackColor = System.Drawing.Color.Navy
        Me.txtApplyFile.ForeColor = System.Drawing.Color.White
        Me.txtApplyFile.Location = New System.Drawing.Point(19, 21)
        Me.txtApplyFile.Name = "txtApplyFile"
        Me.txtApplyFile.ReadOnly = True
        Me.txtApplyFile.Size = New System.Drawing.Size(312, 19)
        Me.txtApplyFile.TabIndex = 103
        Me.txtApplyFile.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(3, 6)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(77, 12)
        Me.Label14.TabIndex = 102
        Me.Label14.Text = "申請ファイル"
        '
        'cmdCreateReleaceFile
        '
        Me.cmdCreateReleaceFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdCreateReleaceFile.Location = New System.Drawing.Point(482, 3)
        Me.cmdCreateReleaceFile.Name = "cmdCreateReleaceFile"
        Me.cmdCreateReleaceFile.Size = New System.Drawing.Size(63, 52)
        Me.cmdCreateReleaceFile.TabIndex = 101
        Me.cmdCreateReleaceFile.TabStop = False
        Me.cmdCreateReleaceFile.Text = "リリース" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ファイル" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "作成"
        Me.objToolTip.SetToolTip(Me.cmdCreateReleaceFile, "リリースファイルの作成")
        Me.cmdCreateReleaceFile.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.Silver
        Me.cmdClose.Location = New System.Drawing.Point(505, 5)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(55, 25)
        Me.cmdClose.TabIndex = 101
        Me.cmdClose.TabStop = False
        Me.cmdClose.Text = "閉じる"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSave.Location = New System.Drawing.Point(442, 5)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(59, 25)
        Me.cmdSave.TabIndex = 100
        Me.cmdSave.TabStop = False
        Me.cmdSave.Text = "作成"
        Me.objToolTip.SetToolTip(Me.cmdSave, "プロファイルの作成")
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'cmdCreateSendAdmin
        '
        Me.cmdCreateSendAdmin.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCreateSendAdmin.Location = New System.Drawing.Point(442, 34)
        Me.cmdCreateSendAdmin.Name = "cmdCreateSendAdmin"
        Me.cmdCreateSendAdmin.Size = New System.Drawing.Size(118, 25)
        Me.cmdCreateSendAdmin.TabIndex = 107
        Me.cmdCreateSendAdmin.TabStop = False
        Me.cmdCreateSendAdmin.Text = "申請書作成"
        Me.objToolTip.SetToolTip(Me.cmdCreateSendAdmin, "申請書作成")
        Me.cmdCreateSendAdmin.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(138, 160)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(299, 12)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "※　本ツールは、FotiGateのVPN向けに作成しています"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(23, 128)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(137, 12)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "プロファイルファイル名"
        '
        'txtProfile
        '
        Me.txtProfile.BackColor = System.Drawing.Color.Navy
        Me.txtProfile.ForeColor = System.Drawing.Color.White
        Me.txtProfile.Location = New System.Drawing.Point(163, 125)
        Me.txtProfile.Name = "txtProfile"
        Me.txtProfile.ReadOnly = True
        Me.txtProfile.Size = New System.Drawing.Size(255, 19)
        Me.txtProfile.TabIndex = 14
        Me.txtProfile.TabStop = False
        Me.txtProfile.Text = " RemoteConnect.prf"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(138, 147)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(413, 12)
        Me.Label11.TabIndex = 27
        Me.Label11.Text = "※　RemoteConnect.pff は、本ツールと同じフォルダに保存してください。"
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Yellow
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.Location = New System.Drawing.Point(310, 176)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(236, 26)
        Me.lblMessage.TabIndex = 102
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'objStatus
        '
        Me.objStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblMessageStatus})
        Me.objStatus.Location = New System.Drawing.Point(0, 447)
        Me.objStatus.Name = "objStatus"
        Me.objStatus.Size = New System.Drawing.Size(566, 22)
        Me.objStatus.TabIndex = 103
        Me.objStatus.Text = "StatusStrip1"
        '
        'lblMessageStatus
        '
        Me.lblMessageStatus.BackColor = System.Drawing.Color.Green
        Me.lblMessageStatus.ForeColor = System.Drawing.Color.White
        Me.lblMessageStatus.Name = "lblMessageStatus"
        Me.lblMessageStatus.Size = New System.Drawing.Size(12, 17)
        Me.lblMessageStatus.Text = "-"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(107, 11)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 12)
        Me.Label12.TabIndex = 104
        Me.Label12.Text = "有効期限"
        '
        'txtYMDRelease
        '
        Me.txtYMDRelease.BackColor = System.Drawing.Color.Green
        Me.txtYMDRelease.ForeColor = System.Drawing.Color.White
        Me.txtYMDRelease.Location = New System.Drawing.Point(163, 8)
        Me.txtYMDRelease.Name = "txtYMDRelease"
        Me.txtYMDRelease.ReadOnly = True
        Me.txtYMDRelease.Size = New System.Drawing.Size(108, 19)
        Me.txtYMDRelease.TabIndex = 105
        Me.txtYMDRelease.TabStop = False
        Me.txtYMDRelease.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(277, 11)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(143, 12)
        Me.Label13.TabIndex = 106
        Me.Label13.Text = "※ 期限超過は再申請必要"
        '
        'lblAdmin
        '
        Me.lblAdmin.BackColor = System.Drawing.Color.Red
        Me.lblAdmin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAdmin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAdmin.ForeColor = System.Drawing.Color.White
        Me.lblAdmin.Location = New System.Drawing.Point(12, 8)
        Me.lblAdmin.Name = "lblAdmin"
        Me.lblAdmin.Size = New System.Drawing.Size(89, 19)
        Me.lblAdmin.TabIndex = 108
        Me.lblAdmin.Text = "開発管理者"
        Me.lblAdmin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Green
        Me.Label19.Location = New System.Drawing.Point(48, 202)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(113, 12)
        Me.Label19.TabIndex = 109
        Me.Label19.Text = "ファイルサーバーIP"
        '
        'txtIP
        '
        Me.txtIP.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtIP.Location = New System.Drawing.Point(163, 199)
        Me.txtIP.MaxLength = 50
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(114, 19)
        Me.txtIP.TabIndex = 16
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(138, 313)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(365, 12)
        Me.Label20.TabIndex = 110
        Me.Label20.Text = "※　共有フォルダのサーバー名は、IPアドレスで指定してください"
        '
        'frmAdminTool
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(566, 469)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.txtIP)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.lblAdmin)
        Me.Controls.Add(Me.cmdCreateSendAdmin)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtYMDRelease)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.objStatus)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtProfile)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.PanDevAdmin)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtShareLog)
        Me.Controls.Add(Me.txtShareUser)
        Me.Controls.Add(Me.txtDomain)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtSignInType)
        Me.Controls.Add(Me.txtKey)
        Me.Controls.Add(Me.txtVPNType)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdminTool"
        Me.Text = "管理者ツール"
        Me.PanDevAdmin.ResumeLayout(False)
        Me.PanDevAdmin.PerformLayout()
        Me.objStatus.ResumeLayout(False)
        Me.objStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtServer As TextBox
    Friend WithEvents txtVPNType As TextBox
    Friend WithEvents txtKey As TextBox
    Friend WithEvents txtSignInType As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents txtDomain As TextBox
    Friend WithEvents txtShareUser As TextBox
    Friend WithEvents txtShareLog As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents PanDevAdmin As Panel
    Friend WithEvents cmdClose As Button
    Friend WithEvents cmdSave As Button
    Friend WithEvents objToolTip As ToolTip
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents txtProfile As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents lblMessage As Label
    Friend WithEvents objStatus As StatusStrip
    Friend WithEvents lblMessageStatus As ToolStripStatusLabel
    Friend WithEvents Label12 As Label
    Friend WithEvents txtYMDRelease As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents cmdCreateSendAdmin As Button
    Friend WithEvents lblAdmin As Label
    Friend WithEvents cmdCreateReleaceFile As Button
    Friend WithEvents Label14 As Label
    Friend WithEvents txtApplyFile As TextBox
    Friend WithEvents txtMACAddr As TextBox
    Friend WithEvents txtAdapterName As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents txtMailAddress As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents cmdOpenFolder As Button
    Friend WithEvents Label18 As Label
    Friend WithEvents txtBaseYMD As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents txtIP As TextBox
    Friend WithEvents Label20 As Label
End Class
