Imports System.Reflection
Imports System.Runtime.Serialization
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

' Rules of the cube application layer (claAppCubeAbstract) that run without a base, on a cube built without its constructor.
Public Class AppCubeAbstractTests

    Private Shared Function Cube() As claAppCubeAbstract
        Dim l_Cube = CType(FormatterServices.GetUninitializedObject(GetType(ReflexCube.ClaAppCubeFacture)), claAppCubeAbstract)
        GetType(claAppCubeAbstract).GetField("_Date_Reference", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(l_Cube, New Date(2024, 3, 10))
        Return l_Cube
    End Function

    <Fact>
    Public Sub KeywordsOfGroupNamesAreReplaced()
        Dim l_dt As New dsMesureConfig.dtGroupeDataTable
        Dim l_Row As dsMesureConfig.dtGroupeRow = l_dt.InitNewRow()
        l_Row.LongName = "Ventes {A-1}"
        l_dt.Rows.Add(l_Row)

        Cube().Mesure_Remplacer_MotsCles_Table(l_dt)

        Assert.Equal("Ventes 2023", l_Row.LongName)
    End Sub

End Class
