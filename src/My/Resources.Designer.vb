Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The project's own resources (My Project/Resources.resx).
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Struct_Assist.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  The 3D view button's image: a blank placeholder.
        '''</summary>
        Friend ReadOnly Property _3dView() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_3dView"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
