Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The project's bitmaps (My\Resources\Resources.resx).
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("VellaZa.Suite.Core.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _16_VSToolBox_Separator() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_16_VSToolBox_Separator"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
