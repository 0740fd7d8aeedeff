''' <summary>Resource id of the texts of the kernel.</summary>
Public NotInheritable Class Asylum
    Public Shared Property IdRes As Integer = 0
End Class

''' <summary>Texts shared by the tooltips of the client.</summary>
Public NotInheritable Class AsyLib
    Public NotInheritable Class ConstRes
        Public Const Txt_Groupe As String = "Groupe"
        Public Const Txt_Pourcentage_de_reussite As String = "Pourcentage de réussite"
    End Class
End Class

''' <summary>Ids of the texts of the application's domains (GetText keys).</summary>
Public Enum eLocal
    MODULE_COMMERCIAL = 1
    QUERIES_ET_CUBES = 2
End Enum
