Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("meldaTra.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MSACCESS_0() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MSACCESS_0"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iexplore_20() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iexplore_20"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
