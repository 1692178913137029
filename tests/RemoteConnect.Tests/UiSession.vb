Imports System.IO
Imports System.Reflection

'-----------------------------------------------------------------------------------------
' 機能   ： テスト用: 1 テスト分の作業フォルダ（設定・デスクトップ・スタブの状態）、
'            UI スレッドでの実行、メッセージボックスへの応答（本文を記録して閉じる）
'-----------------------------------------------------------------------------------------
Public Class UiSession
    Implements IDisposable

    ''' <summary>
    ''' UNC paths on this host correspond to folders under strOffice, where the tests read the files
    ''' the app copies.
    ''' </summary>
    Public Const HOST As String = "127.0.0.5"
    Public Const SHARE_USER As String = "\\" & HOST & "\share\users"
    Public Const SHARE_LOG As String = "\\" & HOST & "\share\log"

    ''' <summary>
    ''' A unique temporary root per session keeps settings, stub state and desktop apart between
    ''' tests.
    ''' </summary>
    Public ReadOnly strRoot As String = Path.Combine(Path.GetTempPath(), "rc-test-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly strState As String = Path.Combine(strRoot, "state")
    Public ReadOnly strDesktop As String = Path.Combine(strRoot, "desktop")
    Public ReadOnly strOffice As String = Path.Combine(strState, "office", HOST, "share")
    ''' <summary>
    ''' The application folder, where the app writes its profile, admin file and log folders, all
    ''' removed again in Dispose.
    ''' </summary>
    Public ReadOnly strAppPath As String = Path.GetDirectoryName(GetType(frmRmtConn).Assembly.Location)
    ''' <summary>
    ''' Message box texts in display order, filled by Answer on the UI thread and read after RunUi
    ''' returns.
    ''' </summary>
    Public ReadOnly lstMessage As New List(Of String)

    ''' <summary>
    ''' Pending one-shot actions keyed by exact form type; Act removes each entry before running it.
    ''' </summary>
    Private ReadOnly mlstAction As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly mlstAnswered As New List(Of Form)
    ''' <summary>
    ''' First exception thrown by a WhenReady action, rethrown by RunUi after the UI thread ends.
    ''' </summary>
    Private mexAction As Exception = Nothing

    Public Sub New()

        Directory.CreateDirectory(Path.Combine(strOffice, "users"))
        Directory.CreateDirectory(Path.Combine(strOffice, "log"))
        Directory.CreateDirectory(strDesktop)
        ' Environment variables are process-wide, so these redirect config, desktop and stub state
        ' for everything started afterwards, including the stubs the app launches.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(strRoot, "config"))
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", strDesktop)
        Environment.SetEnvironmentVariable("REMOTECONNECT_STUB_STATE", strState)
        Environment.SetEnvironmentVariable("REMOTECONNECT_MSTSC_SECONDS", "0.5")
        ' Relative paths used by the app then resolve in its own folder.
        Environment.CurrentDirectory = strAppPath

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

        ' VPN が残っていれば切る（/<host> のリンク）
        Process.Start(New ProcessStartInfo("rasdial.exe", "zVPNCon /disconnect") With {.UseShellExecute = False, .RedirectStandardOutput = True}).WaitForExit()
        ' File.Delete does nothing when the file is absent, but Directory.Delete would throw,
        ' hence the Exists check below.
        For Each strName As String In {frmRmtConn.pFILE_PROFILE, "RemoteConnectAdmin.txt"}
            File.Delete(Path.Combine(strAppPath, strName))
        Next
        For Each strName As String In {"log", "ReleaseFiles"}
            If Directory.Exists(Path.Combine(strAppPath, strName)) Then Directory.Delete(Path.Combine(strAppPath, strName), True)
        Next
        ' The whole temporary root goes last, including config and stub state.
        Directory.Delete(strRoot, True)

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： スタブが受けた呼び出しの記録
    '-----------------------------------------------------------------------------------------
    Public Function Calls() As String()
        Dim strFile As String = Path.Combine(strState, "calls.log")
        ' No record file means no stub has been called since the session started or since a test
        ' deleted it.
        If File.Exists(strFile) = False Then Return {}
        Return File.ReadAllLines(strFile)
    End Function

    ' 記録の中に、期待する呼び出しが順に並んでいる
    Public Sub AssertCallsInOrder(ParamArray aryExpected() As String)
        Dim aryCall() As String = Calls()
        Dim intPos As Integer = -1
        For Each strExpected As String In aryExpected
            ' Each search starts just after the previous match, so the prefixes must occur in
            ' order with other calls allowed between; for calls A, X, B and expected A, B the
            ' positions found are 0 and 2.
            intPos = Array.FindIndex(aryCall, intPos + 1, Function(strCall) strCall.StartsWith(strExpected))
            Assert.True(intPos >= 0, "not called in order: " & strExpected & vbLf & String.Join(vbLf, aryCall))
        Next
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 専用の UI スレッドで実行し、メッセージボックスに応答する
    '-----------------------------------------------------------------------------------------
    Public Sub RunUi(ByVal actBody As Action)

        ' Exceptions from the body are carried out of the thread and rethrown on the caller's
        ' thread with their original stack.
        Dim exBody As Exception = Nothing
        Dim thd As New Threading.Thread(
            Sub()
                ' メッセージボックスへの応答と、フォームの操作（モーダルの中でも応答できるよう別のタイマー）
                Dim tmrAnswer As New Timer With {.Interval = 50}
                ' Timers created on this thread tick on it, even while a modal dialog or message
                ' box runs its own message loop, so they can act during PerformClick or
                ' ShowDialog.
                Dim tmrAction As New Timer With {.Interval = 50}
                AddHandler tmrAnswer.Tick, AddressOf Answer
                AddHandler tmrAction.Tick, AddressOf Act
                tmrAnswer.Start()
                tmrAction.Start()
                Try
                    actBody()
                Catch ex As Exception
                    exBody = ex
                Finally
                    tmrAnswer.Stop()
                    tmrAction.Stop()
                    ' メッセージボックスを先に破棄する（持ち主のフォームより後にファイナライズされないように）
                    For Each frm As Form In mlstAnswered.Concat(Application.OpenForms.Cast(Of Form)()).ToArray()
                        frm.Dispose()
                    Next
                End Try
            End Sub)

        ' Windows Forms and its dialogs need a single-threaded apartment.
        thd.SetApartmentState(Threading.ApartmentState.STA)
        thd.Start()
        ' A hung UI thread becomes a three-minute timeout instead of blocking the whole run.
        If thd.Join(180000) = False Then Throw New TimeoutException("UI thread")
        If exBody IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(exBody).Throw()
        ' A body failure takes precedence; an action failure is rethrown only if the body
        ' succeeded.
        If mexAction IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(mexAction).Throw()

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： フォーム（T）が表示され操作できるようになったら 1 回だけ実行する
    '-----------------------------------------------------------------------------------------
    Public Sub WhenReady(Of T As Form)(ByVal actForm As Action(Of T))
        ' The typed action is wrapped so it can be stored by form type; it runs at most once, on
        ' the first tick where a form of exactly type T is ready.
        mlstAction.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(frm) actForm(DirectCast(frm, T))))
    End Sub

    ' 初回表示の処理（Shown）が終わり（処理中のメッセージを表示して消した）、ボタンが使える
    Public Shared Function IsReady(ByVal frm As Form) As Boolean
        ' Indexing with (0) throws if the form has no lblMessage or no cmdClose, so only forms
        ' with both can be awaited.
        Dim lbl As Control = frm.Controls.Find("lblMessage", True)(0)
        ' Ready means visible, a status message set and then hidden, the default cursor restored
        ' and Close enabled.
        Return frm.Visible AndAlso lbl.Text.Length > 0 AndAlso lbl.Visible = False AndAlso
            frm.Cursor = Cursors.Default AndAlso frm.Controls.Find("cmdClose", True)(0).Enabled
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        ' Message boxes are recognised by an internal form type name and read through a private
        ' field, so this depends on the Windows Forms implementation in use.
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
            lstMessage.Add(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
            mlstAnswered.Add(frm)
            frm.Close()
        Next
    End Sub

    Private Sub Act(ByVal sender As Object, ByVal e As EventArgs)
        ' Iterating a copy lets an action close forms without changing the collection being
        ' walked.
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            Dim intIdx As Integer = mlstAction.FindIndex(Function(kv) kv.Key Is frm.GetType())
            If intIdx < 0 OrElse IsReady(frm) = False Then Continue For

            Dim actForm As Action(Of Form) = mlstAction(intIdx).Value
            ' Removed before running, so a failing or re-entrant tick cannot run it twice.
            mlstAction.RemoveAt(intIdx)
            Try
                actForm(frm)
            Catch ex As Exception
                If mexAction Is Nothing Then mexAction = ex
                ' Closing the form lets a modal caller return instead of waiting for the RunUi
                ' timeout.
                frm.Close()
            End Try
        Next
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 条件が満たされるまでメッセージを処理する
    '-----------------------------------------------------------------------------------------
    Public Shared Sub PumpUntil(ByVal fncDone As Func(Of Boolean), Optional ByVal intTimeout As Integer = 60000)

        Dim sw As Stopwatch = Stopwatch.StartNew()

        ' Messages are pumped between checks so the form's work on this same thread can progress;
        ' after intTimeout milliseconds (60000 by default) it throws.
        Do Until fncDone()
            If sw.ElapsedMilliseconds > intTimeout Then Throw New TimeoutException("PumpUntil")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： メインウィンドウ（既定のインスタンス）を表示し、起動処理の終わりを待つ
    '-----------------------------------------------------------------------------------------
    Public Function ShowMain() As frmRmtConn

        ' The default instance, the same one the tests and WriteProfile address.
        Dim frm As frmRmtConn = My.MyProject.Forms.frmRmtConn

        frm.Show()
        ' Returns only after startup has finished; any startup message box is answered by the
        ' timer during this wait.
        PumpUntil(Function() IsReady(frm))
        Return frm

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： プロファイル(RemoteConnect.prf)をプログラム自身の保存処理で書く
    '-----------------------------------------------------------------------------------------
    Public Sub WriteProfile()

        Dim frm As frmRmtConn = My.MyProject.Forms.frmRmtConn

        ' The profile is written through the app's own save path, with a quote in the key so the
        ' PowerShell escaping is exercised.
        With frm.pinfVPNRec
            .VPN_SERVER = "vpn.office.test"
            .VPN_KEY = "pre'shared"
            .DOMAIN = "OFFICE"
            .IP_ADDRESS = HOST
            .SHARE_USER = SHARE_USER
            .SHARE_LOG = SHARE_LOG
        End With
        ' Saving returns False on success, so a failed save fails the test here.
        Assert.False(frm.pGetSaveVPNProfile(False, True))

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： メインウィンドウで接続する（ユーザーID・パスワード・IPアドレスを入力して Connect）
    '-----------------------------------------------------------------------------------------
    Public Shared Sub Connect(ByVal frm As frmRmtConn, ByVal strUserId As String, ByVal strPassword As String, ByVal strIp As String)
        frm.txtUserId.Text = strUserId
        frm.txtPassWord.Text = strPassword
        frm.txtIpAddress.Text = strIp
        ' The click runs the whole Connect handler on the UI thread, and any message boxes it
        ' shows are answered by the timers meanwhile.
        frm.cmdConnect.PerformClick()
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 管理者ツールを frmRmtConn と同じように開き（bolMaker : 開発管理者）、操作して閉じる
    '-----------------------------------------------------------------------------------------
    Public Sub RunAdminTool(ByVal bolMaker As Boolean, ByVal actTool As Action(Of frmAdminTool))
        ' The action is queued before ShowDialog, which blocks until the tool closes; the Act
        ' timer runs it and closes the tool from inside that modal loop.
        RunUi(Sub()
                  WhenReady(Of frmAdminTool)(Sub(tool)
                                                 actTool(tool)
                                                 tool.Close()
                                             End Sub)
                  Dim frm As New frmAdminTool
                  ' Set before the dialog opens, so the tool starts in the chosen admin mode.
                  frm.PanDevAdmin.Visible = bolMaker
                  frm.ShowDialog()
              End Sub)
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 非公開のメソッド（イベントハンドラなど）を呼ぶ
    '-----------------------------------------------------------------------------------------
    Public Shared Function Invoke(ByVal obj As Object, ByVal strMethod As String, ParamArray aryArg() As Object) As Object
        ' Only non-public instance methods are looked up, so a public method is not found, and two
        ' overloads of the same name make GetMethod throw.
        Return obj.GetType().GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, aryArg)
    End Function

End Class
