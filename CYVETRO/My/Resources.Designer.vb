Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The texts and images of Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("CYVETRO.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ConnectErr() As String
            Get
                Return ResourceManager.GetString("ConnectErr")
            End Get
        End Property

        Friend ReadOnly Property ErrorTitle() As String
            Get
                Return ResourceManager.GetString("ErrorTitle")
            End Get
        End Property

        Friend ReadOnly Property IPAlready() As String
            Get
                Return ResourceManager.GetString("IPAlready")
            End Get
        End Property

        Friend ReadOnly Property IPMine() As String
            Get
                Return ResourceManager.GetString("IPMine")
            End Get
        End Property

        Friend ReadOnly Property LabelVersion() As String
            Get
                Return ResourceManager.GetString("LabelVersion")
            End Get
        End Property

        Friend ReadOnly Property NoNetwork() As String
            Get
                Return ResourceManager.GetString("NoNetwork")
            End Get
        End Property

        Friend ReadOnly Property NotImage() As String
            Get
                Return ResourceManager.GetString("NotImage")
            End Get
        End Property

        Friend ReadOnly Property ReadError() As String
            Get
                Return ResourceManager.GetString("ReadError")
            End Get
        End Property

        Friend ReadOnly Property TimeOut() As String
            Get
                Return ResourceManager.GetString("TimeOut")
            End Get
        End Property

        Friend ReadOnly Property FlashError() As String
            Get
                Return ResourceManager.GetString("FlashError")
            End Get
        End Property

        Friend ReadOnly Property GetRegist() As String
            Get
                Return ResourceManager.GetString("GetRegist")
            End Get
        End Property

        Friend ReadOnly Property LogoClear() As String
            Get
                Return ResourceManager.GetString("LogoClear")
            End Get
        End Property

        Friend ReadOnly Property LogoDelete() As String
            Get
                Return ResourceManager.GetString("LogoDelete")
            End Get
        End Property

        Friend ReadOnly Property LogoEditMode() As String
            Get
                Return ResourceManager.GetString("LogoEditMode")
            End Get
        End Property

        Friend ReadOnly Property LogoRegisterMode() As String
            Get
                Return ResourceManager.GetString("LogoRegisterMode")
            End Get
        End Property

        Friend ReadOnly Property LoadFillFilter() As String
            Get
                Return ResourceManager.GetString("LoadFillFilter")
            End Get
        End Property

        Friend ReadOnly Property SaveFillFilter() As String
            Get
                Return ResourceManager.GetString("SaveFillFilter")
            End Get
        End Property

        Friend ReadOnly Property SaveKeyFilter() As String
            Get
                Return ResourceManager.GetString("SaveKeyFilter")
            End Get
        End Property

        Friend ReadOnly Property DeleteTitle() As String
            Get
                Return ResourceManager.GetString("DeleteTitle")
            End Get
        End Property

        Friend ReadOnly Property Connect() As String
            Get
                Return ResourceManager.GetString("Connect")
            End Get
        End Property

        Friend ReadOnly Property Disconnect() As String
            Get
                Return ResourceManager.GetString("Disconnect")
            End Get
        End Property

        Friend ReadOnly Property FenveLia() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FenveLia"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
