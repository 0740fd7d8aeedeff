Imports System.Reflection
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.WinForm

Public Class WinUserOptionsTests

    Private Shared Sub Champ(ByVal p_Objet As Object, ByVal p_Nom As String, ByVal p_Valeur As Object)
        p_Objet.GetType().GetField(p_Nom, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(p_Objet, p_Valeur)
    End Sub

    ' The client as its start leaves it once the licence check has passed: the bag holds what the
    ' check hands on (the check itself refuses here and no key is made), the client base is opened
    ' but unreachable (no SQL Server), and its registry would give the server's options and cubes.
    Private Shared Function Utilisateur(ByVal p_Jetons As String, ByVal p_Roles As Long, ByVal p_Roles_Cube As Long) As claWinUser
        Dim oBag As New claBag(False)
        Dim oApp As New ClaAppLayer(oBag)
        Dim oBases As New dsBase0
        Dim oRowBase = oBases.crmx_base.Newcrmx_baseRow()
        oRowBase.type_moteur = "sql"
        oRowBase.datasourcename = "tcp:localhost,1"
        oRowBase.databasename = "reflex"
        oRowBase.login = "reflex"
        oRowBase.password = ""
        Dim oBase As New ReflexClient.DataLayer.claDataBaseClient()
        Assert.False(oBase.Initialize(oRowBase, 1))
        GetType(ClaAppLayer).Assembly.GetType("ReflexClient.AppLayer.modGlobales").GetField("oDataBase").SetValue(Nothing, oBase)
        Champ(oApp, "m_DataBase", oBase)
        Champ(oApp, "m_Pref_Serveur", New claAppPrefServeur())
        Champ(oApp, "m_Srv_Option_CRM", True)
        Champ(oApp, "m_Liste_Cube_Serveur", New List(Of eTypeCube) From {eTypeCube.cubeDevis, eTypeCube.cubeFacture, eTypeCube.cubeAchat})

        ' The licence tokens as the activation key hands them on ("number:count"), applied as the
        ' licence check does once the key is accepted.
        Dim oOptions As New CalreVo.Kernel.claChaineOptions("", p_Jetons)
        oBag.UserLicence.Option_CRM = oOptions.GetOptionJeton(3) > 0
        ReflexCube.claAppCubeProvider.Definir_Options_Cle_Activation(oBag, oOptions)
        oBag.UserInfo.Id_User = 7
        oBag.UserInfo.Environnement_Defini = True
        oBag.UserInfo.Privilege.Roles = p_Roles
        oBag.UserInfo.Privilege.Roles_Cube = p_Roles_Cube

        Dim oUser As New claWinUser(oBag, oApp)
        Try
            oUser.Definir_Options()
        Catch ex As Exception
            ' Its last steps read the user's profile from the server, absent here; the options
            ' are set before them.
        End Try
        Return oUser
    End Function

    Private Shared Function Bit(ByVal p_Rang As Short) As Long
        Return CLng(2 ^ (p_Rang - 1))
    End Function

    <Fact>
    Public Sub TheLicenceOptionsTheServerAndTheRightsGiveTheOptionsAndTheirTokens()
        ' Rights to see the quote and invoice cubes but not the purchase cube, and to administer cubes.
        Dim oUser = Utilisateur("3:1,5:1", Bit(ePrivilege.CubeAdministration), Bit(eTypeCube.cubeDevis) Or Bit(eTypeCube.cubeFacture))

        Assert.True(oUser.Option_CRM_Acceder_Admin_Uniquement)
        Assert.Equal({eTypeCube.cubeDevis, eTypeCube.cubeFacture}, oUser.Liste_Cube_User.ToArray())
        Assert.True(oUser.Option_CubesAdministrer)
        ' One two-digit hexadecimal token each: 03 for the CRM, then each cube's token.
        Assert.Equal("030509", oUser.Construire_Chaine_Jetons())
    End Sub

    <Fact>
    Public Sub WithoutTheLicenceCrmOptionNeitherTheServerNorTheRightsOpenTheCrm()
        Dim oUser = Utilisateur("5:1", Bit(ePrivilege.CRM_Lecture), Bit(eTypeCube.cubeDevis))

        Assert.False(oUser.Option_CRM_Acceder_Admin_Uniquement)
        Assert.False(oUser.Option_CubesAdministrer)
        Assert.Equal("05", oUser.Construire_Chaine_Jetons())
    End Sub

End Class
