Partial Public Class claAppCubeConso
    '-- Common
    Private _oBag As ReflexClient.Common.claBag
    Private _oDataCubeConso As ReflexClient.DataLayer.claDataCubeConso
    Private _ErrorMsg As String = ""

    ''' <summary>
    ''' Constructeur de claAppCubeConso
    ''' </summary>
    ''' <param name="p_oBag">Objet de Bag. Voir le Kernel</param>
    Public Sub New(ByVal p_oBag As ReflexClient.Common.claBag)
        '-- Récupération du Bag
        _oBag = p_oBag
        '-- Déclaration des classes d'acces données
        _oDataCubeConso = New ReflexClient.DataLayer.claDataCubeConso(oDataBase)
    End Sub

    ''' <summary>
    ''' Propriete : Message d'erreur
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Ecris la date de dernier lancement de l'import dans le registre de sauvegarde
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub p_DefinirFecha()
        Dim l_Now As Date = Now
        oDataBase.Registre.WriteKey("vg_DateDernierImportXMLDonneesTableConsolidee", CalreVo.Kernel.DateTimeTools.DateTimeToISO(l_Now))
    End Sub

    ''' <summary>
    ''' Renvoie la liste des codes consolidations, par table.
    ''' </summary>
    ''' <param name="ds">DataSet</param>
    ''' <param name="p_Id_Table">Niveau de table consolidé</param>
    ''' <remarks></remarks>
    Public Sub Fill_Liste_Codes_Consolides(ByVal ds As DataSet, ByVal p_Id_Table As eSchemaTable)
        '-- Vidage prealable du DataSet
        ds.Clear()
        _oDataCubeConso.Fill_Liste_Codes_Consolides(ds, p_Id_Table)
    End Sub

    ''' <summary>
    ''' Codes de consolidation d'une table (ceux de sa table parent pour une table qui en a une)
    ''' </summary>
    Public Sub Fill_Liste_Codes(ByVal ds As ReflexClient.Common.dsConsolidation1, ByVal p_SchemaTable As ReflexClient.Common.claSchemaTable)
        '-- Vidage prealable du DataSet
        ds.Clear()
        If p_SchemaTable.Id_Table_Parent > 0 Then
            _oDataCubeConso.Fill_Liste_Codes(ds, CType(p_SchemaTable.Id_Table, eSchemaTable), CType(p_SchemaTable.Id_Table_Parent, eSchemaTable))
        Else
            _oDataCubeConso.Fill_Liste_Codes(ds, CType(p_SchemaTable.Id_Table, eSchemaTable))
        End If
    End Sub

    ''' <summary>
    ''' Fill pour l'ecran de Detail de Consolidation
    ''' </summary>
    ''' <param name="ds">dataset</param>
    ''' <remarks></remarks>
    Public Sub Fill_Liste_Conso_parEnv(ByVal ds As ReflexClient.Common.dsConsolidation0, ByVal p_Id_Env_Source As Integer)
        '-- Vidage prealable du DataSet
        ds.Clear()
        _oDataCubeConso.Fill_Liste_Conso_parEnv(ds, p_Id_Env_Source)
    End Sub

    ''' <summary>
    ''' Fill pour l'ecran de Detail de Consolidation
    ''' </summary>
    ''' <param name="ds">dataset</param>
    ''' <remarks></remarks>
    Public Sub Fill_Liste_Conso_parTable(ByVal ds As ReflexClient.Common.dsConsolidation0, ByVal p_Id_Table As eSchemaTable)
        '-- Vidage préalable du DataSet
        ds.Clear()
        _oDataCubeConso.Fill_Liste_Conso_parTable(ds, p_Id_Table)
    End Sub

    ''' <summary>
    ''' Procedure de mise a jour du Detail de Consolidation
    ''' </summary>
    ''' <param name="ds">Dataset de detail de consolidation</param>
    ''' <remarks></remarks>
    Public Sub Update_Detail_Conso(ByVal ds As ReflexClient.Common.dsConsolidation0)
        _oDataCubeConso.Update_Detail_Conso(ds.GetChanges())
    End Sub

    ''' <summary>
    ''' Ajoute une Consolidation et ses Postes
    ''' </summary>
    ''' <param name="p_ds_Liste">dataset CODE/LIB Consolidation</param>
    ''' <param name="p_SchemaTable">Le schema de table de la conso (Conso table parent et lib table depuis ce param, la table conso = p_ds_Liste.crmks_consolidation.Id_Table</param>
    ''' <param name="p_Cod_Parent_Consolidation">Code parent de consolidation</param>
    ''' <param name="p_Cod_Consolidation">Code de consolidation</param>
    ''' <param name="p_Lib_Consolidation">Libelle de consolidation</param>
    Public Function Update_Liste_Conso(ByVal p_ds_Liste As ReflexClient.Common.dsConsolidation1, ByVal p_SchemaTable As ReflexClient.Common.claSchemaTable _
                                       , ByVal p_Cod_Parent_Consolidation As String, ByVal p_Cod_Consolidation As String, ByVal p_Lib_Consolidation As String) As Boolean
        _ErrorMsg = ""
        Dim lrow_select As ReflexClient.Common.dsConsolidation1.crmks_consolidationRow
        Dim l_Id_Table_Parent As eSchemaTable
        '-- Cherche si la consolidation etait associee a une autre table, si c'est le cas, il faut supprimer le lien
        l_Id_Table_Parent = oDataBase.Schema.Get_Id_Table_Enfant(p_SchemaTable.Id_Table)
        If p_SchemaTable.Id_Table_Parent > 0 Then
            If Not p_Verif_Conso_Parent(p_ds_Liste, p_SchemaTable, p_Cod_Parent_Consolidation, p_Cod_Consolidation, p_Lib_Consolidation) Then
                oDataBase.Rollback()
                Return False
            End If
        Else
            '-- Verification du libelle
            If Not p_Verif_Lib_Conso_Unique(p_ds_Liste, p_SchemaTable.Id_Table, p_Cod_Consolidation, p_Lib_Consolidation) Then
                oDataBase.Rollback()
                Return False
            End If
        End If
        oDataBase.BeginTransaction()
        For Each lrow_select In p_ds_Liste.crmks_consolidation.Rows
            If l_Id_Table_Parent > 0 Then
                If lrow_select.cod_consolidation <> p_Cod_Consolidation Then
                    If Not _oDataCubeConso.RAZ_Consolidation_Enfant(CShort(l_Id_Table_Parent), CShort(lrow_select.id_env_source), lrow_select.cod_source) Then
                        oDataBase.Rollback()
                        Return False
                    End If
                End If
            End If
            '-- Mise a jour de la nouvelle conso
            lrow_select.cod_consolidation = p_Cod_Consolidation
            lrow_select.lib_consolidation = p_Lib_Consolidation
            If Not _oDataCubeConso.Update_Consolidation(p_SchemaTable.Id_Table, lrow_select) Then
                oDataBase.Rollback()
                Return False
            End If
        Next
        '-- Mise a jour correcte
        '-- Si on est la, alors c'est que tout a marche. Enregistrement de la date de l'import
        p_DefinirFecha()
        oDataBase.Commit()
        Return True
    End Function

    ''' <summary>
    ''' Importation des données d'une table de consolidation
    ''' </summary>
    ''' <param name="p_nom_fichier">Fichier d'importation.</param>
    ''' <remarks></remarks>
    Public Function ImportXML_Donnees_Table_Conso(ByVal p_nom_fichier As String) As Boolean
        '-- Variables de fonction
        Dim l_bln_Res As Boolean
        Dim l_ds As New ReflexClient.Common.dsConsolidation0
        '-- Debut de la fonction
        If Dir(p_nom_fichier) = "" Then
            _ErrorMsg = "" & p_nom_fichier
            Return False
        End If
        Try
            l_ds.ReadXml(p_nom_fichier)
        Catch ex As Exception
            _ErrorMsg = ex.Message
            l_bln_Res = False
            Return l_bln_Res
        End Try
        '-- Suppression prealable des données existantes.
        If Not _oDataCubeConso.RAZ_TableConso_Entiere() Then
            _ErrorMsg = _oDataCubeConso.ErrorMsg
            l_bln_Res = False
            Return l_bln_Res
        End If
        '-- Parcours des données
        If _oDataCubeConso.Update_Detail_Conso(l_ds) Then
            l_bln_Res = True
        Else
            _ErrorMsg = _oDataCubeConso.ErrorMsg
            l_bln_Res = False
        End If
        Return l_bln_Res
    End Function

    ''' <summary>
    ''' Suppression de toutes les consolidations
    ''' </summary>
    Public Function RAZ_TableConso_Entiere() As Boolean
        '-- Variables de fonction
        Dim lb_Res As Boolean
        '-- Debut de la fonction
        _ErrorMsg = ""
        lb_Res = _oDataCubeConso.RAZ_TableConso_Entiere
        If Not lb_Res Then
            _ErrorMsg = _oDataCubeConso.ErrorMsg
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Raz une table de consolidation
    ''' </summary>
    Public Function RAZ_TableConso_1_Table(ByVal p_Id_Table As eSchemaTable) As Boolean
        '-- Variables de fonction
        Dim l_Id_Table_Enfant As eSchemaTable
        '-- Debut de la fonction
        _ErrorMsg = ""
        l_Id_Table_Enfant = oDataBase.Schema.Get_Id_Table_Enfant(p_Id_Table)
        If l_Id_Table_Enfant > 0 Then
            If Not _oDataCubeConso.RAZ_TableConso_1_Table(l_Id_Table_Enfant) Then
                _ErrorMsg = _oDataCubeConso.ErrorMsg
                Return False
            End If
        End If
        '-- Suppression de la table de consolidation demandee
        If Not _oDataCubeConso.RAZ_TableConso_1_Table(p_Id_Table) Then
            _ErrorMsg = _oDataCubeConso.ErrorMsg
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Pour une table de niveau inférieur : le code parent est requis, et le libellé unique pour le code.
    ''' </summary>
    Private Function p_Verif_Conso_Parent(ByVal p_ds_Liste As ReflexClient.Common.dsConsolidation1, ByVal p_SchemaTable As ReflexClient.Common.claSchemaTable, ByVal p_Cod_Parent_Consolidation As String, ByVal p_Cod_Consolidation As String, ByVal p_Lib_Consolidation As String) As Boolean
        If String.IsNullOrWhiteSpace(p_Cod_Parent_Consolidation) Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "ConsoParentAbsent", "Le code de consolidation parent est obligatoire.")
            Return False
        End If
        Return p_Verif_Lib_Conso_Unique(p_ds_Liste, p_SchemaTable.Id_SchemaTable, p_Cod_Consolidation, p_Lib_Consolidation)
    End Function

    ''' <summary>
    ''' verifie que l'ensemble des lib conso sont unique pour chaque code conso
    ''' </summary>

    Private Function p_Verif_Lib_Conso_Unique(ByVal p_ds_Liste As ReflexClient.Common.dsConsolidation1, ByVal p_Id_Table As eSchemaTable, ByVal p_Cod_Consolidation As String, ByVal p_Lib_Consolidation As String) As Boolean
        '-- Variables de fonction
        Dim lb_Res As Boolean
        Dim lds_Res As New ReflexClient.Common.dsConsolidation0
        Dim lrow_Select As ReflexClient.Common.dsConsolidation0.crmks_consolidationRow
        '-- Debut de la fonction
        lb_Res = _oDataCubeConso.Fill_Liste_Conso_parCodeConso(lds_Res, p_Id_Table, p_Cod_Consolidation)
        For Each lrow_Select In lds_Res.crmks_consolidation.Rows
            If lrow_Select.lib_consolidation.ToLower <> p_Lib_Consolidation.ToLower AndAlso Not p_ds_Liste.crmks_consolidation.ExistsCode(lrow_Select.id_env_source, lrow_Select.cod_parent_source, lrow_Select.cod_source) Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "", "")
                Return False
            End If
        Next
        Return True
    End Function

End Class
