Imports VSDataLayer.BaseDonnees.claDataBase
Imports VSDataLayer.DataTable
Imports VSFramework.TripleDesEncryption
Imports VSApplicationLayer.claDataRoot

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

#Region "Attributs protégés"
    '  Attributs protégés
#End Region


#Region "Enregistrement de dataset"

    ''' <summary>
    ''' Enregistrer un dataset dans une table dont le nom est donné en paramètre par bulkcopy, dans une transaction.
    ''' Si p_TableJumelleACreer est à True, les lignes sont aussi enregistrées dans la table jumelle
    ''' </summary>
    ''' <param name="ds_source"></param>
    ''' <param name="p_nom_table"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Enregistrer_Dataset_Bulkcopy(ByVal ds_source As DataSet, ByVal p_nom_table As String, Optional ByVal p_TableJumelleACreer As Boolean = False) As Boolean
        Dim r As Boolean
        f_Raz_indicateurs()
        While True
            ' aucune table dans le dataset source
            If ds_source.Tables.Count() = 0 Then
                r = True
                Exit While
            End If
            ' test si rows count > 0
            If ds_source.Tables(0).Rows.Count = 0 Then
                r = True
                Exit While
            End If
            ' Démarrage de la transaction
            If oDataBase.BeginTransaction = False Then
                f_Set_ErrorMsg("Impossible de démarrer la transaction : " & oDataBase.ErrorMsg)
                r = False
                Exit While
            End If

            ' Maj de table a partir du dataset source, il suffit juste d'affecter a la colonne le nom de la table
            ds_source.Tables(0).TableName = p_nom_table

            ' si l'insert ramene false
            If oDataBase.BulkCopy_DataTable(ds_source, p_nom_table, 180, 1000) = False Then
                f_Set_ErrorMsg("Impossible de démarrer la transaction : " & oDataBase.ErrorMsg)
                oDataBase.Rollback()
                r = False
                Exit While
            End If

            ' migrer les enregistrements dans la table jumelle
            If p_TableJumelleACreer = True Then
                Dim dsJumelle As New DataSet
                Dim bExiste As Boolean
                ' une copie de la table source ds_source est faite
                dsJumelle = ds_source.Clone
                dsJumelle.Tables(0).TableName = p_nom_table & cst_vs_suffixe_tab_jumelle_excel
                bExiste = False

                ' supprimer les colonnes parasites : celles qui suivent la colonne datastate, jusqu'à la première colonne VS_EXPORT
                Dim alColonneParasite As New ArrayList
                Dim c As DataColumn
                For Each c In dsJumelle.Tables(0).Columns
                    If c.ColumnName.ToLower = cst_champ_datastate Then
                        bExiste = True
                        Continue For
                    End If
                    If bExiste = True Then
                        If c.ColumnName.ToLower.StartsWith(cst_vs_export) Then Exit For
                        alColonneParasite.Add(c.ColumnName)
                    End If
                Next
                For Each s As String In alColonneParasite
                    dsJumelle.Tables(0).Columns.Remove(s)
                Next

                'Insertion des lignes standard s'il n'y en a pas dans la source. Si le champ n'existe pas, on ne vérifie pas
                If Enregistrer_Dataset_Ajouter_ligne_Std_si_Absente(ds_source, dsJumelle) = False Then
                    oDataBase.Rollback()
                    r = False
                    Exit While
                End If

                If oDataBase.BulkCopy_DataTable(dsJumelle, dsJumelle.Tables(0).TableName, 180, 1000) = False Then
                    f_Set_ErrorMsg("Impossible de démarrer la transaction : " & oDataBase.ErrorMsg)
                    oDataBase.Rollback()
                    r = False
                    Exit While
                End If
            End If

            If oDataBase.Commit = True Then
                r = True
                Exit While
            End If

            f_Set_ErrorMsg("Impossible de démarrer la transaction : " & oDataBase.ErrorMsg)
            r = False
            Exit While
        End While

        Return r

    End Function

    ''' <summary>
    ''' La table source et destination peuvent avoir des colonnes différentes / ou avoir des position de colonne différente
    ''' donc on transfère seulement les colonnes de la table destination
    ''' </summary>
    ''' <param name="ds_source"></param>
    ''' <param name="ds_dest"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Enregistrer_Dataset_Ajouter_ligne_Std_si_Absente(ds_source As DataSet, ds_dest As DataSet) As Boolean
        Dim r As Boolean
        Dim bligneIdentique As Boolean = True
        While True
            If ds_source Is Nothing Then
                f_Set_ErrorMsg("ds_source null")
                r = False
                Exit While
            End If
            If ds_dest Is Nothing Then
                f_Set_ErrorMsg("ds_dest nulll")
                r = False
                Exit While
            End If
            If ds_source.Tables.Count = 0 Then
                f_Set_ErrorMsg("aucune table dans le dataset source")
                r = False
                Exit While
            End If
            Dim dt_source As DataTable = ds_source.Tables(0)
            If ds_dest.Tables.Count = 0 Then
                f_Set_ErrorMsg("aucune table dans le dataset destination")
                r = False
                Exit While
            End If
            Dim dt_dest As DataTable = ds_dest.Tables(0)
            If dt_source.Rows.Count = 0 Then
                r = True
                Exit While
            End If
            If dt_dest.Rows.Count <> 0 Then
                ' la table destination doit être vide
                f_Set_ErrorMsg("la table destination doit être vide")
                r = False
                Exit While
            End If
            ' On boucle sur les lignes sources
            For Each dr_source As DataRow In dt_source.Rows
                ' nouvelle ligne de la table cible
                Dim dr_cible As DataRow = dt_dest.NewRow
                bligneIdentique = True
                ' chaque colonne de la table cible
                For Each col As DataColumn In dt_dest.Columns
                    dr_cible(col.ColumnName) = dr_source(col.ColumnName)

                    If col.ColumnName.ToLower.StartsWith("vs_champ") = True Then
                        ' toutes les colonnes de type vs_Champ sont concernés. Comme ce sont des dropdown, la source peut contenir un champ vide
                        ' mais ceci n'est pas possible coté destination car la colonne choix dans le select peut contenir -18 en lieu et place d'un null
                        If IsDBNull(dr_cible(col.ColumnName)) = True Then dr_cible(col.ColumnName) = 0

                        If bligneIdentique = True Then
                            If dr_cible(col.ColumnName) <> 0 Then bligneIdentique = False
                        End If
                    End If
                Next

                If bligneIdentique = False Then
                    dt_dest.Rows.Add(dr_cible)
                End If
            Next
            r = True
            Exit While
        End While
        Return r
    End Function

    Private Function Enregistrer_Dataset_V44_Copier_Dr_Source_Dans_dr_Destination__Old(ds_source As DataSet, ds_destination As DataSet) As Boolean
        ' le dataset source et le dataset destination peuvent avoir une structure différente
        ' toutes les colonnes de la source sont copiées dans la destination

        ' NB: les champs datastate et status sont donc recopiés seulement si ils existent dans les deux structures source et destination de même nom

        Dim r As Boolean
        f_Raz_indicateurs()
        While True
            If ds_source Is Nothing Then
                ' la source n'existe pas
                f_Set_ErrorMsg("Dataset source inexistant")
                r = False
                Exit While
            End If

            If ds_destination Is Nothing Then
                ' la destination n'existe pas
                f_Set_ErrorMsg("Dataset destination inexistant")
                r = False
                Exit While
            End If

            If ds_source.Tables.Count = 0 Then
                f_Set_ErrorMsg("Aucune table dans le dataset source")
                r = False
                Exit While
            End If

            Dim dt_source As DataTable = ds_source.Tables(0)

            If ds_destination.Tables.Count = 0 Then
                f_Set_ErrorMsg("Aucune table dans le dataset destination")
                r = False
                Exit While
            End If

            Dim dt_destination As DataTable = ds_destination.Tables(0)

            If dt_source.Rows.Count = 0 Then
                ' pas d'enregistrement dans la source
                r = True
                Exit While
            End If

            If dt_destination.Rows.Count <> 0 Then
                ' on devrait avoir aucune ligne dans la destination
                f_Set_ErrorMsg("La destination doit vide")
                r = False
                Exit While
            End If

            For Each dr_source_row As DataRow In dt_source.Rows
                ' aucun enregistrement dans la cible. On copie la ligne de la source dans la ligne du dataset destination
                Dim dr_destination_row As DataRow = dt_destination.NewRow

                ' les données sources sont insérées dans la table destination
                For Each col As DataColumn In dt_source.Columns
                    dr_destination_row(col.ColumnName) = dr_source_row(col.ColumnName)
                Next
                dt_destination.Rows.Add(dr_destination_row)

            Next
            r = True
            Exit While
        End While

        Return r
    End Function


    Public Function Fill_ListeBloc(ByVal ds As DataSet) As Boolean
        ds.Clear()
        Return Me._oDataCube.Fill_Liste_Bloc_TableCube(ds)

    End Function

#End Region


End Class
