' Passes scenario-detail and available-stage requests to one claDataOpportEtape object built from
' the environment id and the inherited database. Fill methods clear the dataset first, and a
' failed update leaves its message in _ErrorMsg.
Imports System.Data.SqlClient
Imports ReflexClient.DataLayer
Imports ReflexClient.Common


Public Class claAppOpportConfig
    Inherits claAppRoot


    Dim _oDataOpportEtape As claDataOpportEtape

    Sub New(p_oBag As claBag, ByVal p_Id_env As Integer)
        MyBase.New(p_oBag)
        _Id_env = p_Id_env
        ' _Id_env must be assigned first, because the data object is built with it.
        _oDataOpportEtape = New claDataOpportEtape(_Id_env, oDataBase)

    End Sub


    Public Sub Fill_Liste_ScenarioDet_ByScenario(ByVal ds As dsScenarioDet1, ByVal p_id_scenario_vente As Byte)

        ' Clearing first keeps rows from an earlier load out of the result.
        ds.Clear()
        _oDataOpportEtape.Fill_Liste_ScenarioDet_ByScenario(ds, p_id_scenario_vente)


    End Sub

    Public Sub Fill_Liste_EtapeDispo_ByScenario(ByVal ds As dsEtapeVente0, ByVal p_id_scenario_vente As Byte, ByVal p_id_etape_origine As Integer)

        ds.Clear()
        _oDataOpportEtape.Fill_Liste_EtapeDispo_ByScenario(ds, p_id_scenario_vente, p_id_etape_origine)

    End Sub

    Public Function Update_Liste_ScenarioDet(ByVal ds As dsScenarioDet1) As Boolean

        If _oDataOpportEtape.Update_Liste_ScenarioDet(ds) Then
            Return True
        Else
            ' Callers read the failure reason from this object.
            _ErrorMsg = _oDataOpportEtape.ErrorMsg
            Return False
        End If

    End Function



End Class
