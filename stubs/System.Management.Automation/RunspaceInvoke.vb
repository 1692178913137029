'-----------------------------------------------------------------------------------------
' 機能   ： 代替品（スタブ）: PowerShell の RunspaceInvoke
'          VPN のコマンドレット (Add-VpnConnection, Remove-VpnConnection, Get-VpnConnection) を
'          スタブの状態フォルダ（環境変数 REMOTECONNECT_STUB_STATE）の電話帳で実行する
'-----------------------------------------------------------------------------------------
Public Class RunspaceInvoke

    Private ReadOnly mstrState As String
    Private ReadOnly mstrPhoneBook As String

    Public Sub New()

        mstrState = System.Environment.GetEnvironmentVariable("REMOTECONNECT_STUB_STATE")
        If String.IsNullOrEmpty(mstrState) Then mstrState = "/tmp/remoteconnect-stubs"
        mstrPhoneBook = System.IO.Path.Combine(mstrState, "phonebook")
        System.IO.Directory.CreateDirectory(mstrPhoneBook)

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： コマンドの実行
    '-----------------------------------------------------------------------------------------
    Public Function Invoke(ByVal strCommand As String) As Collections.ObjectModel.Collection(Of PSObject)

        Dim lstToken As List(Of String) = Split2Token(strCommand)
        Dim dicParam As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim colRsl As New Collections.ObjectModel.Collection(Of PSObject)
        Dim strName As String = ""
        Dim strEntry As String = ""
        Dim intCnt As Integer = 1

        System.IO.File.AppendAllText(System.IO.Path.Combine(mstrState, "calls.log"), "PowerShell " & strCommand & vbLf)

        ' -名前 値 / -スイッチ
        While intCnt < lstToken.Count
            ' A bare token is read as a parameter name, never bound by position as in PowerShell.
            If intCnt + 1 < lstToken.Count AndAlso lstToken(intCnt + 1).StartsWith("-") = False Then
                dicParam(lstToken(intCnt).TrimStart("-"c)) = Unquote(lstToken(intCnt + 1))
                intCnt += 2
            Else
                dicParam(lstToken(intCnt).TrimStart("-"c)) = "True"
                intCnt += 1
            End If
        End While

        If dicParam.TryGetValue("Name", strName) Then strEntry = System.IO.Path.Combine(mstrPhoneBook, strName)

        Select Case lstToken(0).ToLower

            Case "add-vpnconnection"
                If strEntry.Length = 0 Then Throw New ArgumentException("Add-VpnConnection : -Name is required.")
                If System.IO.File.Exists(strEntry) AndAlso dicParam.ContainsKey("Force") = False Then
                    Throw New InvalidOperationException(strName & " : A VPN connection object with the same name already exists.")
                End If
                System.IO.File.WriteAllLines(strEntry, dicParam.Select(Function(kv) kv.Key & "=" & kv.Value))

            Case "remove-vpnconnection"
                If strEntry.Length = 0 OrElse System.IO.File.Exists(strEntry) = False Then
                    Throw New InvalidOperationException(strName & " : The VPN connection cannot be found.")
                End If
                System.IO.File.Delete(strEntry)

            Case "get-vpnconnection"
                ' Every entry is returned whatever -Name was given, with only Name and
                ' ServerAddress set. The real Get-VpnConnection filters by -Name and reports many
                ' more properties.
                For Each strFile As String In System.IO.Directory.GetFiles(mstrPhoneBook)
                    Dim objEntry As New PSObject
                    For Each strLine As String In System.IO.File.ReadAllLines(strFile)
                        Dim aryKv() As String = strLine.Split({"="c}, 2)
                        If aryKv(0) = "Name" OrElse aryKv(0) = "ServerAddress" Then objEntry.Members(aryKv(0)) = New PSMemberInfo With {.Value = aryKv(1)}
                    Next
                    colRsl.Add(objEntry)
                Next

            Case Else
                ' PowerShell reports an unknown command as CommandNotFoundException, not
                ' NotSupportedException.
                Throw New NotSupportedException(lstToken(0) & " : The term is not recognized by this stand-in.")

        End Select

        Return colRsl

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： コマンドラインの分割（単一引用符の中の '' は ' を表す）
    '-----------------------------------------------------------------------------------------
    Private Function Split2Token(ByVal strCommand As String) As List(Of String)

        Return System.Text.RegularExpressions.Regex.Matches(strCommand, "'(?:[^']|'')*'|\S+").Cast(Of System.Text.RegularExpressions.Match)().Select(Function(m) m.Value).ToList()

    End Function

    Private Function Unquote(ByVal strToken As String) As String

        If strToken.Length >= 2 AndAlso strToken.StartsWith("'") AndAlso strToken.EndsWith("'") Then
            Return strToken.Substring(1, strToken.Length - 2).Replace("''", "'")
        End If
        Return strToken

    End Function

End Class
