Option Strict On
Option Explicit On


Namespace My.Resources

    'Strongly-typed access to the images in My/Resources.resx.
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("PrivaTo.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property TALDAVEXDownButton() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TALDAVEXDownButton"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TALDAVEXUpButton() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TALDAVEXUpButton"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
