Imports System.IO
Imports ReflexClient.Common
Imports ReflexCube

''' <summary>
''' claAppCubeProvider makes each of the ten cubes from its type, as the licence step does once the application layer is up (every cube activated):
''' each cube gets its information row (type, table, key, abbreviations). The user settings the bag writes go to a
''' folder of the test's own.
''' </summary>
Public Class CubeProviderTests

    <Fact>
    Public Sub EachOfTheTenCubesIsMadeWithItsInformationRow()
        Dim l_Ancien As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim l_Dossier As String = Path.Combine(Path.GetTempPath(), "p004c_cube_" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", l_Dossier)
        Try
            Dim l_Bag As New claBag(False)
            Dim l_App As New ReflexClient.AppLayer.ClaAppLayer(l_Bag)
            claAppCubeProvider.Autoriser_Toutes_Options_Cube(l_Bag)

            Dim l_Attendus As eTypeCube() = {eTypeCube.cubeDevis, eTypeCube.cubecommande, eTypeCube.cubeFacture, eTypeCube.cubeAchat,
                eTypeCube.cubeMarge, eTypeCube.cubeStacomfac, eTypeCube.cubeOpport, eTypeCube.cubeProduction,
                eTypeCube.cubeLivraison, eTypeCube.cubeAffretement}
            Assert.Equal(l_Attendus, claAppCubeProvider.Liste_Cube_Dispo.Take(10).ToArray())
            Assert.Equal(l_Attendus, claAppCubeProvider.Liste_Cube_Licence.ToArray())

            Dim l_Tables As New List(Of String)
            For Each l_Type As eTypeCube In l_Attendus
                Dim l_Cube = claAppCubeProvider.NewCube_Lite(l_Bag, l_Type)
                Assert.True(l_Cube.IsReady)
                Assert.Equal(l_Type, l_Cube.TypeCube)
                Assert.Equal(CShort(l_Type), l_Cube.Info.TypeCube)
                Assert.Equal(l_Cube.NomTableCube, l_Cube.Info.NomTableCube)
                Assert.False(String.IsNullOrEmpty(l_Cube.Info.NomTableCube), l_Type.ToString)
                Assert.False(String.IsNullOrEmpty(l_Cube.Info.Abreviation), l_Type.ToString)
                Assert.Equal(l_Cube.Info.Abreviation, l_Cube.CodeCube)
                l_Tables.Add(l_Cube.Info.NomTableCube)
            Next
            Assert.Equal(10, l_Tables.Distinct().Count())
            Assert.Equal("Entete_Commande_Ach", claAppCubeProvider.NewCube_Lite(l_Bag, eTypeCube.cubeAchat).Info.NomTableCube)

            ' The licence table holds the ten rows; the price cube is synchronised by its parent cube.
            Assert.Equal(10, claAppCubeProvider.dt_CubeInfoLicence.Rows.Count)
            Assert.Equal(9, claAppCubeProvider.Liste_Cube_Licence_Synchronisable.Count)
            Assert.DoesNotContain(eTypeCube.cubeMarge, claAppCubeProvider.Liste_Cube_Licence_Synchronisable)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", l_Ancien)
            If Directory.Exists(l_Dossier) Then Directory.Delete(l_Dossier, True)
        End Try
    End Sub

End Class
