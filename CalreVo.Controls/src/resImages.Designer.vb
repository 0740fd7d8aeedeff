<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class resImages

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
    End Sub

    '<summary>
    '  Returns the cached ResourceManager instance used by this class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(StringTable.cmj(37912), GetType(resImages).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '<summary>
    '  Overrides the current thread's CurrentUICulture property for all
    '  resource lookups using this strongly typed resource class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property BitmapResource1() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38396), resourceCulture), System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource1() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38347), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource2() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38338), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource3() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38364), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource4() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38318), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource5() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38306), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource6() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38328), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource7() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38286), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property BitmapResource2() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38276), resourceCulture), System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property BitmapResource3() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38300), resourceCulture), System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource8() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38251), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource9() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38268), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property BitmapResource4() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38260), resourceCulture), System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource10() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38221), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource11() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38208), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource12() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38187), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property IconResource13() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject(StringTable.cmj(38202), resourceCulture), System.Drawing.Icon)
        End Get
    End Property

End Class
