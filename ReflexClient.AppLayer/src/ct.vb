Imports System.Reflection

''' <summary>
''' Constantes de la couche application.
''' </summary>
Public NotInheritable Class ct

    ''' <summary>Préfixe des noms des bases client (celui de la couche données).</summary>
    Public Const ReflexBaseName As String = "crm_"

    ''' <summary>Type de moteur d'une base client : SQL Server (valeur de la couche données).</summary>
    Public Const ENGINE_TYPE_CLIENT As String = "sql"

    ''' <summary>Ligne du journal pour un échec de connexion : {0} le login, {1} le message.</summary>
    Public Const CTR_ERR_CONNEXION As String = "Echec de connexion de {0} : {1}"

    Public Enum eTypeInfo
        Title
        Description
    End Enum

    ''' <summary>Titre ou description déclaré par une assembly (vide s'il ne l'est pas).</summary>
    Public Shared Function AssemblyInfo(ByVal p_Assembly As Assembly, ByVal p_Type As eTypeInfo) As String
        Select Case p_Type
            Case eTypeInfo.Title
                Dim l_Titre As AssemblyTitleAttribute = p_Assembly.GetCustomAttribute(Of AssemblyTitleAttribute)()
                Return If(l_Titre Is Nothing, "", l_Titre.Title)
            Case Else
                Dim l_Description As AssemblyDescriptionAttribute = p_Assembly.GetCustomAttribute(Of AssemblyDescriptionAttribute)()
                Return If(l_Description Is Nothing, "", l_Description.Description)
        End Select
    End Function

End Class

''' <summary>Identifiants des ressources de textes enregistrées auprès de la localisation.</summary>
Public NotInheritable Class ClaAppResx
    Public Enum TypeBase
        Commun = 1
        Client = 2
    End Enum
End Class
