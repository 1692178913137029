'-----------------------------------------------------------------------------------------
' 機能   ： 代替品（スタブ）: PowerShell の PSObject
'          Get-VpnConnection の結果 1 件（Members("Name").Value など）
'-----------------------------------------------------------------------------------------
Public Class PSObject

    Public ReadOnly Members As New Dictionary(Of String, PSMemberInfo)(StringComparer.OrdinalIgnoreCase)

End Class

Public Class PSMemberInfo

    Public Value As Object

End Class
