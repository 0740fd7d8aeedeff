Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Images of the export file types (resAppImages.resx).</summary>
    Friend Class resAppImages

        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ReflexClient.AppLayer.resAppImages", GetType(resAppImages).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property ExportFichier_Xlsx() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExportFichier_Xlsx", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property ExportFichier_CsvPointVirgule() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExportFichier_CsvPointVirgule", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property ExportFichier_CsvVirgule() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExportFichier_CsvVirgule", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property ExportFichier_Txt() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExportFichier_Txt", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Class

End Namespace
