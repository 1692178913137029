'-----------------------------------------------------------------------------------------
' 機能   ： リソース (My Project\Resources.resx)
'-----------------------------------------------------------------------------------------
Namespace My.Resources

    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("RemoteConnect.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property accessibilitycpl_10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("accessibilitycpl_10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
