Namespace My.Resources
    
    '''<summary>
    '''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class resImagesGraph
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ReflexClient.WinForm.resImagesGraph", GetType(resImagesGraph).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
        '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property Aire_2D_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Aire_2D_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Aire_2D_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Aire_2D_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Aire_2D_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Aire_2D_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Aire_2D_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Aire_2D_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Aire_3D_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Aire_3D_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Aire_3D_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Aire_3D_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Aire_3D_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Aire_3D_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Aire_3D_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Aire_3D_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Anneau() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Anneau", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_2D_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_2D_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_2D_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_2D_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_2D_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_2D_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_2D_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_2D_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_3D_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_3D_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_3D_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_3D_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_3D_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_3D_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_3D_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_3D_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_Cylindre_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_Cylindre_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_Cylindre_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_Cylindre_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_Cylindre_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_Cylindre_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Barres_Cylindre_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barres_Cylindre_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Bulles_2D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bulles_2D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Bulles_3D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bulles_3D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Courbe_2D_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Courbe_2D_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Courbe_2D_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Courbe_2D_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Courbe_3D_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Courbe_3D_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Courbe_3D_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Courbe_3D_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Entonnoir() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Entonnoir", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_2D_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_2D_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_2D_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_2D_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_2D_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_2D_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_2D_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_2D_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_3D_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_3D_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_3D_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_3D_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_3D_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_3D_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_3D_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_3D_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_3D_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_3D_5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_Cylindre_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_Cylindre_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_Cylindre_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_Cylindre_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_Cylindre_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_Cylindre_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_Cylindre_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_Cylindre_4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Histogramme_Cylindre_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Histogramme_Cylindre_5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Nuage_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Nuage_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Nuage_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Nuage_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Pyramide() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pyramide", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Radar_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Radar_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Radar_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Radar_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Radar_Plein_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Radar_Plein_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Radar_Plein_2_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Radar_Plein_2_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Secteur() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Secteur", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TreeMap() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TreeMap", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Class
End Namespace
