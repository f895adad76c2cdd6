Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ElviLia.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Banking() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Banking"), Byte())
            End Get
        End Property

        Friend ReadOnly Property FinBanks() As Byte()
            Get
                Return CType(ResourceManager.GetObject("FinBanks"), Byte())
            End Get
        End Property

        Friend ReadOnly Property d_add() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("d_add"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property d_down() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("d_down"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property bank_gear_ico() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("bank_gear_ico"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property elvilia2023() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("elvilia2023"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
