Namespace My.Resources

    ' The messages of Resources.resx.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("FanduineW1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ErrCloseAVR() As String
            Get
                Return ResourceManager.GetString("ErrCloseAVR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrCloseFT232RL() As String
            Get
                Return ResourceManager.GetString("ErrCloseFT232RL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrConnectFT232RL() As String
            Get
                Return ResourceManager.GetString("ErrConnectFT232RL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrEraseAVR() As String
            Get
                Return ResourceManager.GetString("ErrEraseAVR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrFailWriteEEPROM() As String
            Get
                Return ResourceManager.GetString("ErrFailWriteEEPROM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrFailWriteFlash() As String
            Get
                Return ResourceManager.GetString("ErrFailWriteFlash", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrFailWriteFuse() As String
            Get
                Return ResourceManager.GetString("ErrFailWriteFuse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrHFuseLimit() As String
            Get
                Return ResourceManager.GetString("ErrHFuseLimit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrInputFuse() As String
            Get
                Return ResourceManager.GetString("ErrInputFuse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrOpenFT232RL() As String
            Get
                Return ResourceManager.GetString("ErrOpenFT232RL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrPrepairAVR() As String
            Get
                Return ResourceManager.GetString("ErrPrepairAVR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrReadEEPROM() As String
            Get
                Return ResourceManager.GetString("ErrReadEEPROM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrReadEEPROMFile() As String
            Get
                Return ResourceManager.GetString("ErrReadEEPROMFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrReadFlash() As String
            Get
                Return ResourceManager.GetString("ErrReadFlash", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrReadFlashFile() As String
            Get
                Return ResourceManager.GetString("ErrReadFlashFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrReadFuse() As String
            Get
                Return ResourceManager.GetString("ErrReadFuse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrReadSignature() As String
            Get
                Return ResourceManager.GetString("ErrReadSignature", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrSetFT232RLMode() As String
            Get
                Return ResourceManager.GetString("ErrSetFT232RLMode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrSetFT232RLSpeed() As String
            Get
                Return ResourceManager.GetString("ErrSetFT232RLSpeed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrUnsuportedDevice() As String
            Get
                Return ResourceManager.GetString("ErrUnsuportedDevice", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrWriteEEPROM() As String
            Get
                Return ResourceManager.GetString("ErrWriteEEPROM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrWriteFlash() As String
            Get
                Return ResourceManager.GetString("ErrWriteFlash", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrWriteFuse() As String
            Get
                Return ResourceManager.GetString("ErrWriteFuse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgWriteOK() As String
            Get
                Return ResourceManager.GetString("MsgWriteOK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgwriteSuccess() As String
            Get
                Return ResourceManager.GetString("MsgwriteSuccess", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
