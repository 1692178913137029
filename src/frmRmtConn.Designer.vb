<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRmtConn
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRmtConn))
        Me.cmdConnect = New System.Windows.Forms.Button()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.objStatus = New System.Windows.Forms.StatusStrip()
        Me.lblMessageStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.txtPassWord = New System.Windows.Forms.TextBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtIpAddress = New System.Windows.Forms.TextBox()
        Me.objToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtFirstYMD = New System.Windows.Forms.TextBox()
        Me.ChkLock = New System.Windows.Forms.CheckBox()
        Me.cmdAdmin = New System.Windows.Forms.Button()
        Me.txtPrevTime = New System.Windows.Forms.TextBox()
        Me.objStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdConnect
        '
        Me.cmdConnect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConnect.Image = My.Resources.Resources.accessibilitycpl_10
        Me.cmdConnect.Location = New System.Drawing.Point(214, 6)
        Me.cmdConnect.Name = "cmdConnect"
        Me.cmdConnect.Size = New System.Drawing.Size(59, 45)
        Me.cmdConnect.TabIndex = 0
        Me.cmdConnect.TabStop = False
        Me.objToolTip.SetToolTip(Me.cmdConnect, "リモート接続を開始します")
        Me.cmdConnect.UseVisualStyleBackColor = False
        '
        'lstLog
        '
        Me.lstLog.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.Location = New System.Drawing.Point(5, 101)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(329, 95)
        Me.lstLog.TabIndex = 1
        Me.lstLog.TabStop = False
        '
        'objStatus
        '
        Me.objStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblMessageStatus})
        Me.objStatus.Location = New System.Drawing.Point(0, 199)
        Me.objStatus.Name = "objStatus"
        Me.objStatus.Size = New System.Drawing.Size(338, 22)
        Me.objStatus.TabIndex = 2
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
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Yellow
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.Location = New System.Drawing.Point(45, 145)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(236, 26)
        Me.lblMessage.TabIndex = 3
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Green
        Me.Label1.Location = New System.Drawing.Point(4, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "ユーザー名"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Green
        Me.Label2.Location = New System.Drawing.Point(5, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "パスワード"
        '
        'txtUserId
        '
        Me.txtUserId.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserId.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtUserId.Location = New System.Drawing.Point(72, 6)
        Me.txtUserId.MaxLength = 50
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(136, 19)
        Me.txtUserId.TabIndex = 6
        '
        'txtPassWord
        '
        Me.txtPassWord.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassWord.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPassWord.Location = New System.Drawing.Point(72, 30)
        Me.txtPassWord.MaxLength = 20
        Me.txtPassWord.Name = "txtPassWord"
        Me.txtPassWord.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassWord.Size = New System.Drawing.Size(136, 19)
        Me.txtPassWord.TabIndex = 7
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.Silver
        Me.cmdClose.Location = New System.Drawing.Point(279, 6)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(55, 45)
        Me.cmdClose.TabIndex = 8
        Me.cmdClose.TabStop = False
        Me.cmdClose.Text = "閉じる"
        Me.objToolTip.SetToolTip(Me.cmdClose, "Remote接続を終了します")
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "IPアドレス"
        '
        'txtIpAddress
        '
        Me.txtIpAddress.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtIpAddress.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtIpAddress.Location = New System.Drawing.Point(72, 55)
        Me.txtIpAddress.Name = "txtIpAddress"
        Me.txtIpAddress.Size = New System.Drawing.Size(136, 19)
        Me.txtIpAddress.TabIndex = 10
        Me.objToolTip.SetToolTip(Me.txtIpAddress, "リモートデスクトップのパソコン")
        '
        'txtFirstYMD
        '
        Me.txtFirstYMD.BackColor = System.Drawing.Color.Navy
        Me.txtFirstYMD.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFirstYMD.ForeColor = System.Drawing.Color.White
        Me.txtFirstYMD.Location = New System.Drawing.Point(214, 78)
        Me.txtFirstYMD.Name = "txtFirstYMD"
        Me.txtFirstYMD.ReadOnly = True
        Me.txtFirstYMD.Size = New System.Drawing.Size(120, 19)
        Me.txtFirstYMD.TabIndex = 11
        Me.txtFirstYMD.TabStop = False
        Me.txtFirstYMD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.objToolTip.SetToolTip(Me.txtFirstYMD, "初回利用日")
        '
        'ChkLock
        '
        Me.ChkLock.AutoSize = True
        Me.ChkLock.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkLock.Location = New System.Drawing.Point(72, 80)
        Me.ChkLock.Name = "ChkLock"
        Me.ChkLock.Size = New System.Drawing.Size(134, 16)
        Me.ChkLock.TabIndex = 12
        Me.ChkLock.TabStop = False
        Me.ChkLock.Text = "ユーザー名の編集ロック"
        Me.objToolTip.SetToolTip(Me.ChkLock, "編集のロックを解除し、ユーザー名/パスワードを入力可とする")
        Me.ChkLock.UseVisualStyleBackColor = True
        '
        'cmdAdmin
        '
        Me.cmdAdmin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdAdmin.Location = New System.Drawing.Point(7, 76)
        Me.cmdAdmin.Name = "cmdAdmin"
        Me.cmdAdmin.Size = New System.Drawing.Size(55, 21)
        Me.cmdAdmin.TabIndex = 13
        Me.cmdAdmin.TabStop = False
        Me.cmdAdmin.Text = "admin"
        Me.objToolTip.SetToolTip(Me.cmdAdmin, "Remote接続を終了します")
        Me.cmdAdmin.UseVisualStyleBackColor = False
        '
        'txtPrevTime
        '
        Me.txtPrevTime.BackColor = System.Drawing.Color.Green
        Me.txtPrevTime.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPrevTime.ForeColor = System.Drawing.Color.White
        Me.txtPrevTime.Location = New System.Drawing.Point(214, 55)
        Me.txtPrevTime.Name = "txtPrevTime"
        Me.txtPrevTime.ReadOnly = True
        Me.txtPrevTime.Size = New System.Drawing.Size(120, 19)
        Me.txtPrevTime.TabIndex = 14
        Me.txtPrevTime.TabStop = False
        Me.txtPrevTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.objToolTip.SetToolTip(Me.txtPrevTime, "前回接続日時")
        '
        'frmRmtConn
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(338, 221)
        Me.Controls.Add(Me.txtPrevTime)
        Me.Controls.Add(Me.cmdAdmin)
        Me.Controls.Add(Me.ChkLock)
        Me.Controls.Add(Me.txtFirstYMD)
        Me.Controls.Add(Me.txtIpAddress)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.txtPassWord)
        Me.Controls.Add(Me.txtUserId)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.objStatus)
        Me.Controls.Add(Me.lstLog)
        Me.Controls.Add(Me.cmdConnect)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRmtConn"
        Me.Text = "RemoteConnect"
        Me.objStatus.ResumeLayout(False)
        Me.objStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdConnect As Button
    Friend WithEvents lstLog As ListBox
    Friend WithEvents objStatus As StatusStrip
    Friend WithEvents lblMessageStatus As ToolStripStatusLabel
    Friend WithEvents lblMessage As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtUserId As TextBox
    Friend WithEvents txtPassWord As TextBox
    Friend WithEvents cmdClose As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents txtIpAddress As TextBox
    Friend WithEvents objToolTip As ToolTip
    Friend WithEvents txtFirstYMD As TextBox
    Friend WithEvents ChkLock As CheckBox
    Friend WithEvents cmdAdmin As Button
    Friend WithEvents txtPrevTime As TextBox
End Class
