Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The messages of Messages.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Messages

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("CYVETRO.Messages", GetType(Messages).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property UnitRemove() As String
            Get
                Return ResourceManager.GetString("UnitRemove")
            End Get
        End Property
    End Module
End Namespace
