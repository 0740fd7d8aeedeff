Imports ReflexClient.Common
Imports CalreVo.Data

Partial Public Class claDataBaseServeur
    Inherits claDataBaseReflex

    Public Function Get_Modif_Histo() As Integer

        With _histoCommand

            If Not .ExecuteScalar Then f_Throw_Error(.ErrorMsg, .CommandText, "", "")

            If IsDBNull(.Result) Then
                _historyModifId = 1
            Else
                _historyModifId = CInt(.Result + 1)
            End If

        End With

        Return -1

    End Function

    'Purpose: remplit dsModifHisto avec le resultat de la selection (ie les lignes de ModifHisto0
    '         portant id_modif_histo spécifié en param) dans la table ModifHisto.
    'Inputs : Le dataset dsModifHisto + l'indentifiant de l'historisation du DetailCommand.
    'Returns: True si pas d'erreur, False sinon.
    Public Function Fill_Detail_Modif_Histo(ByVal ds As dsModifHisto0,
                                ByVal p_id_modif_histo As Integer) As Boolean

        With _detailAdapter

            .SelectText = csORD_SELECT_MODIF_HISTO

            .SelectParameters(csWHE_SELECT_MODIF_HISTO_ID) = p_id_modif_histo

            If Not .Fill(ds) _
            Then f_Throw_Error(.ErrorMsg, .SelectText, "", "")

            Return True

        End With

    End Function

    Public Function Update_Detail_Modif_Histo(ByVal ds As dsModifHisto0) As Boolean

        With _detailAdapter

            If Not .Update(ds) Then f_Throw_Error(.ErrorMsg, "", "", "")
            Return True

        End With

    End Function

    ''' <summary>Supprime l'historique des modifications antérieur à une date (Result_Count : lignes supprimées).</summary>
    Public Function Purge_Modif_Histo(ByVal p_date_purge As Date) As Boolean

        ConfigureSession()

        With _oDataObjectProvider.NewDataCommand
            .CommandText = "DELETE FROM crmx_modif_histo WHERE date_modif < @date_purge"
            .AddParameter("@date_purge", "date_modif", eDataType.Date, False)
            .Parameters("@date_purge") = p_date_purge

            If Not .ExecuteNonQuery Then
                f_Catch_Error(.ErrorMsg, .CommandText, "Purge_Modif_Histo", p_date_purge.ToString())
                Return False
            End If

            _Result_Count = .RowCount
        End With

        Return True

    End Function

End Class
