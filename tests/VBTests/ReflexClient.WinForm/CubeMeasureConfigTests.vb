Imports ReflexClient.WinForm

Public Class CubeMeasureConfigTests

    <Fact>
    Public Sub AMeasureGridWithoutTheStandardFilterShowsAllItsMeasures()
        Using oGrille As New CtlGrilleConfigMesures()
            oGrille.dt_Mesure = New DataTable("dtMesure")
            With oGrille.dt_Mesure.Columns
                .Add("FieldName")
                .Add("LongName")
                .Add("GroupPath")
                .Add("Standard", GetType(Boolean))
                .Add("Generic", GetType(Boolean))
                .Add("Position", GetType(Integer))
            End With
            oGrille.dt_Mesure.Rows.Add("mesure_ca", "Chiffre d'affaires", "Ventes", True, False, 1)
            oGrille.dt_Mesure.Rows.Add("mesure_marge", "Marge", "Ventes", False, False, 2)

            oGrille.InitGrille()
            oGrille.Charger_Grille()

            Assert.Equal(2, oGrille.dv_Mesure.Count)
        End Using
    End Sub

End Class
