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

End Class
