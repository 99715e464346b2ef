Namespace My.Resources

    'プロジェクトのリソース(My Project\Resources.resx)を読み込むモジュール
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("RenveLin.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property orcapusher() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("orcapusher"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
