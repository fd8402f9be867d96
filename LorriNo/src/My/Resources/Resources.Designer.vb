Namespace My.Resources

    ''' <summary>
    ''' Accès aux ressources de LorriNo (Resources.resx).
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LorriNo.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _48px_Crystal_Clear_app_error() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_48px_Crystal_Clear_app_error"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
