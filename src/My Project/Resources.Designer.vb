Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("FastPush.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property aapt() As Byte()
            Get
                Return CType(ResourceManager.GetObject("aapt"), Byte())
            End Get
        End Property

        Friend ReadOnly Property adb() As Byte()
            Get
                Return CType(ResourceManager.GetObject("adb"), Byte())
            End Get
        End Property

        Friend ReadOnly Property AdbWinApi() As Byte()
            Get
                Return CType(ResourceManager.GetObject("AdbWinApi"), Byte())
            End Get
        End Property

        Friend ReadOnly Property AdbWinUsbApi() As Byte()
            Get
                Return CType(ResourceManager.GetObject("AdbWinUsbApi"), Byte())
            End Get
        End Property

        Friend ReadOnly Property ChangeLog() As String
            Get
                Return ResourceManager.GetString("ChangeLog")
            End Get
        End Property
    End Module
End Namespace
