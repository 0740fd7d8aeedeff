Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to My Project\Resources.resx: the revision number of the version, the
    '''  logos and icon shown by the About dialog and the licence, the help image of frmAdminServeur.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("AdminReflexClient.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        '''<summary>Third number of the version (Major.Minor.Revision.Build).</summary>
        Friend ReadOnly Property Revision() As String
            Get
                Return ResourceManager.GetString("Revision", Culture)
            End Get
        End Property

        Friend ReadOnly Property ReflexClient_4_100() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ReflexClient_4_100", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReflexClient_4_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ReflexClient_4_16", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReflexClient() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("ReflexClient", Culture), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Help_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Help_16", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
