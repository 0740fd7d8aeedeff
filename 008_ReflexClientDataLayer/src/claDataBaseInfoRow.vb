Imports System.Runtime.CompilerServices
Imports ReflexClient.Common

''' <summary>
''' Informations de connexion d'une base à partir de sa ligne crmx_base.
''' </summary>
Public Module claDataBaseInfoRow

    <Extension()>
    Public Function ToDataBaseInfo(ByVal p_rowBase As dsBase0.crmx_baseRow) As claDataBaseInfo
        Dim l_Info As New claDataBaseInfo
        With l_Info
            .Moteur = f_Valeur(p_rowBase, "type_moteur")
            .DataSourceName = f_Valeur(p_rowBase, "datasourcename")
            .DataBaseName = f_Valeur(p_rowBase, "databasename")
            .DriverName = f_Valeur(p_rowBase, "drivername")
            .Login = f_Valeur(p_rowBase, "login")
            .Password = f_Valeur(p_rowBase, "password")
            .Nom_Base = f_Valeur(p_rowBase, "nom_base")
        End With
        Return l_Info
    End Function

    Private Function f_Valeur(ByVal p_row As DataRow, ByVal p_Colonne As String) As String
        If IsDBNull(p_row(p_Colonne)) Then Return ""
        Return CStr(p_row(p_Colonne))
    End Function

End Module
