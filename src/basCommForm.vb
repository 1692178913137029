''' <summary>
''' WinForms helpers for busy feedback and layout: showing or hiding a message label with the
''' matching cursor, enabling or disabling buttons (and optionally text boxes) through nested
''' containers, and centring a form on its screen. pShowMessageLabel pumps the message queue itself,
''' so the label is painted before a long synchronous task that follows on the UI thread.
''' pGetSaveFormSetting acts only when asked to get, and then places the form by hand.
''' </summary>
Module basCommForm

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 処理中メッセージの表示・非表示
    '-----------------------------------------------------------------------------------------
    Public Sub pShowMessageLabel(ByVal frm As Form, ByVal lbl As Label, ByVal bolShow As Boolean, ByVal strMsg As String, ByVal intCount As Integer)

        Dim intCnt As Integer = 0

        lbl.Text = strMsg
        lbl.Visible = bolShow

        If bolShow Then
            lbl.BringToFront()
            frm.Cursor = Cursors.WaitCursor
        Else
            frm.Cursor = Cursors.Default
        End If

        ' 表示を反映させる
        For intCnt = 1 To intCount
            ' Each DoEvents call processes pending messages so the label and cursor repaint. If
            ' intCount is 0 or less, the loop does not run and the change may not show until the
            ' current handler returns.
            Application.DoEvents()
        Next

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： ボタンの使用可・不可
    '-----------------------------------------------------------------------------------------
    Public Sub pEnabledCommandBoutton(ByVal ctlParent As Control, ByVal bolEnabled As Boolean, ByVal bolTextBox As Boolean, ByVal bolChild As Boolean)

        For Each ctl As Control In ctlParent.Controls

            ' Only the children are changed, never ctlParent itself. Text boxes are changed only
            ' when bolTextBox is set.
            If TypeOf ctl Is Button Then ctl.Enabled = bolEnabled
            If bolTextBox AndAlso TypeOf ctl Is TextBox Then ctl.Enabled = bolEnabled

            ' コンテナ内のボタン
            If bolChild AndAlso ctl.HasChildren Then pEnabledCommandBoutton(ctl, bolEnabled, bolTextBox, bolChild)

        Next

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： フォームの表示位置の取得・保存
    '-----------------------------------------------------------------------------------------
    Public Sub pGetSaveFormSetting(ByVal bolGet As eGetSave, ByVal frm As Form,
                                   ByVal bolLocation As Boolean, ByVal bolSize As Boolean, ByVal bolCenterScreen As Boolean,
                                   ByVal bolCenterParent As Boolean, ByVal bolWindowState As Boolean, ByVal bolMaximized As Boolean,
                                   ByVal bolTopMost As Boolean)

        Dim rctScreen As Rectangle

        ' Any value other than eGet returns at once without changing the form.
        If bolGet <> eGetSave.eGet Then Exit Sub

        ' 画面の中央に表示する
        If bolCenterScreen Then
            rctScreen = Screen.FromControl(frm).WorkingArea
            ' Manual is needed so that the Location set next is kept when the form is shown,
            ' rather than replaced by the start-position rule.
            frm.StartPosition = FormStartPosition.Manual
            ' Integer division centres the form in the working area, which excludes the taskbar. A
            ' 1920x1040 area at 0,0 and an 800x600 form give the point (560, 220).
            frm.Location = New Point(rctScreen.Left + (rctScreen.Width - frm.Width) \ 2, rctScreen.Top + (rctScreen.Height - frm.Height) \ 2)
        End If

    End Sub

End Module
