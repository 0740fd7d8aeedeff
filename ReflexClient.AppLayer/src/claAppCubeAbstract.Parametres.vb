Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ReflexClient.Common

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

    ''' <summary>
    ''' Upper bound 9 gives ten entries, which f_Lire_Parametres fills from keys numbered 1 to 10;
    ''' f_Raz_Parametres_Configuration recreates the array with the same size.
    ''' </summary>
    Public Parametre_Code_Stat(9) As sParametrePrileza

#Region "Paramètres et filtres du cube"
    ' Paramètres ERP (libellé et activation) dont dépendent des colonnes : codes statistiques, champs libres
    ' client (zpar) et ligne de commande, en-têtes de commande / livraison / achat, devis (znum), dépendances
    ' de production.
    Public Parametre_Devise As String = ""
    ''' <summary>
    ''' Upper bound 2 gives three entries for each of these arrays, and Parametre_Dependance_Prod's
    ''' bound of 29 gives thirty.
    ''' </summary>
    Public Parametre_Client_zpar(2) As sParametrePrileza
    Public Parametre_Ligne_Commande(2) As sParametrePrileza
    Public Parametre_Devis_znum(2) As sParametrePrileza
    Public Parametre_Dependance_Prod(29) As sParametrePrileza
    Public Parametre_Entete_Commande As sParametrePrileza
    Public Parametre_Entete_Livraison As sParametrePrileza
    Public Parametre_Entete_Commande_Ach As sParametrePrileza

    ' Filtres choisis par l'utilisateur avant le remplissage
    Public FiltreInclureAnnules As Boolean
    Public Filtre_Granularite As Integer
    ''' <summary>
    ''' These filters start True before any user choice, while the other boolean filters start
    ''' False.
    ''' </summary>
    Public FiltreSpecif_Cde_Commerciale As Boolean = True
    Public FiltreSpecif_Cde_Production As Boolean = True
    Public FiltreSpecif_Cde_Autre As Boolean = True
    Public FiltreSpecif_Dev_Acceptes As Boolean
    Public FiltreSpecif_Dev_Renouvellement As Boolean
    Public FiltreSpecif_Dev_Representatifs As Boolean
    Public FiltreSpecif_Aff_Definitif As Boolean = True
    Public FiltreSpecif_Opport_Etat As String = ""
    Public FiltreSpecif_Opport_Etape As String = ""
    Public FiltreSpecif_Opport_Probabilite As String = ""
    Public FiltreSpecif_Prv_Dossier_Histo As Boolean
    Public FiltreSpecif_Prv_Dossier_Clos As Boolean

    ''' <summary>
    ''' Clears all parameter values by replacing each array with a new one of the same size and each
    ''' header parameter with a new instance, so the f_MiseAJour_Actualiser methods then read into
    ''' fresh entries. Any reference to an old array kept elsewhere still sees the old values. Of
    ''' the user filters, only Filtre_Commerciaux_ou_Acheteurs is reset; the others keep their
    ''' values.
    ''' </summary>
    Protected Sub f_Raz_Parametres_Configuration()
        Parametre_Devise = ""
        Filtre_Commerciaux_ou_Acheteurs = ""
        Parametre_Code_Stat = New sParametrePrileza(9) {}
        Parametre_Code_Stat_PF = New sParametrePrileza(9) {}
        Parametre_Code_Stat_Affret = New sParametrePrileza(1) {}
        Parametre_Client_zpar = New sParametrePrileza(2) {}
        Parametre_Ligne_Commande = New sParametrePrileza(2) {}
        Parametre_Devis_znum = New sParametrePrileza(2) {}
        Parametre_Dependance_Prod = New sParametrePrileza(29) {}
        Parametre_Entete_Commande = New sParametrePrileza
        Parametre_Entete_Livraison = New sParametrePrileza
        Parametre_Entete_Commande_Ach = New sParametrePrileza
    End Sub

    ''' <summary>Lire dans le registre d'environnement l'activation et le libellé des paramètres (racine & numéro).</summary>
    Private Sub f_Lire_Parametres(ByVal p_Parametres() As sParametrePrileza, ByVal p_Racine As String)
        ' Registry keys count from 1 while the array counts from 0. For a ten-entry array the loop
        ' reads root & "1_Actif" through root & "10_Actif" into indexes 0 to 9, and an empty array
        ' reads nothing.
        For i As Integer = 1 To p_Parametres.Length
            ' A missing activation key falls back to the text "False", so the parameter stays
            ' inactive; stored text that CBool cannot convert throws.
            p_Parametres(i - 1).Actif = CBool(Registre_ReadKey_Env(p_Racine & i.ToString & "_Actif", "False", False))
            p_Parametres(i - 1).Libelle = Registre_ReadKey_Env(p_Racine & i.ToString & "_Libelle", "", False)
        Next
    End Sub

    Protected Sub f_MiseAJour_Actualiser_Parametres_Code_Stat()
        f_Lire_Parametres(Parametre_Code_Stat, "Parametre_Code_Stat_")
    End Sub

    Protected Sub f_MiseAJour_Actualiser_Parametres_Code_Stat_PF()
        f_Lire_Parametres(Parametre_Code_Stat_PF, "Parametre_Code_Stat_PF_")
    End Sub

    Protected Sub f_MiseAJour_Actualiser_Parametres_Code_Stat_Affret()
        f_Lire_Parametres(Parametre_Code_Stat_Affret, "Parametre_Code_Stat_Affret_")
    End Sub

    Protected Sub f_MiseAJour_Actualiser_Parametres_Client()
        f_Lire_Parametres(Parametre_Client_zpar, "Parametre_Client_")
    End Sub

    Protected Sub f_MiseAJour_Actualiser_Parametres_Commande()
        f_Lire_Parametres(Parametre_Ligne_Commande, "Parametre_Ligne_Commande_")
        ' The single order header uses fixed key names, read outside the numbered loop used for
        ' the line parameters.
        Parametre_Entete_Commande.Actif = CBool(Registre_ReadKey_Env("Parametre_Entete_Commande_Actif", "False", False))
        Parametre_Entete_Commande.Libelle = Registre_ReadKey_Env("Parametre_Entete_Commande_Libelle", "", False)
    End Sub
#End Region


#Region "Get_table_config_Consolidation"
    ''' <summary>
    ''' Builds a new consolidation table from the schema fields whose ConsoArbo is 2, one row per
    ''' field. Each row takes its parent and code columns from the field's own Cod columns when they
    ''' are filled, and otherwise from its display parent or field name. AcceptChanges leaves the
    ''' returned rows Unchanged.
    ''' </summary>
    Public Function Get_table_config_Consolidation() As dsCubeConfig.dtCubeConsolidationDataTable
        Dim LstConsolidation As New dsCubeConfig.dtCubeConsolidationDataTable
        Dim LstChampView As New DataView(_dsCubeSchema.dtCubeChamp)

        LstChampView.RowFilter = "ConsoArbo = " & 2
        For Each drvChamp As DataRowView In LstChampView
            Dim rowChamp As dsCubeSchema.dtCubeChampRow = CType(drvChamp.Row, dsCubeSchema.dtCubeChampRow)
            Dim rowDest As dsCubeConfig.dtCubeConsolidationRow = CType(LstConsolidation.NewRow, dsCubeConfig.dtCubeConsolidationRow)
            rowDest.id_Table = rowChamp.DisplayTableId
            ' Trim makes a value of only spaces count as blank, so such a field falls back to
            ' DisplayParent.
            If Not String.IsNullOrEmpty(rowChamp.CodParent.Trim) Then
                rowDest.CodParentColumn = rowChamp.CodParent
            Else
                rowDest.CodParentColumn = rowChamp.DisplayParent
            End If
            If Not String.IsNullOrEmpty(rowChamp.CodColumn.Trim) Then
                rowDest.CodColumn = rowChamp.CodColumn
            Else
                ' Example: a field with a blank CodColumn and FieldName "X" gets CodColumn "X".
                rowDest.CodColumn = rowChamp.FieldName
            End If
            rowDest.Consolidation = rowChamp.Consolidation
            LstConsolidation.Rows.Add(rowDest)
        Next
        LstConsolidation.AcceptChanges()
        Return LstConsolidation
    End Function
#End Region
#Region "Schema"
    ''' <summary>
    ''' Appends the fixed system categories after those already in p_dtCubeCategorie. Positions
    ''' continue from the largest existing Position, or from 0 on an empty table, and each row takes
    ''' the next number. With an existing maximum of 7, the fourteen rows get positions 8 to 21, all
    ''' in the "Caractérisations" group.
    ''' </summary>
    Private Sub f_Schema_Ajouter_Categories_Base(ByRef p_dtCubeCategorie As dsCubeConfig.dtCubeCategorieDataTable)
        Dim cRow As dsCubeConfig.dtCubeCategorieRow
        Dim cPosition As Integer

        If p_dtCubeCategorie.Rows.Count = 0 Then
            cPosition = 0
        Else
            ' The column maximum is used, not the row count, so gaps in earlier positions are kept
            ' and new rows always follow the highest one.
            cPosition = CInt(p_dtCubeCategorie.Compute("max([Position])", ""))
        End If
        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "CACHE"
        ' This first cache category is filterable and zoomable, while the rows after it, up to the
        ' revision-key block, only set RowAxis to False.
        cRow.LongName = Loc.GetText(Asy.IdRes, "AnaCache", "Anályse de cache")
        cRow.IsFilterable = True
        cRow.IsZoomable = True
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "CACHE_LITE"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictCacheMax", "Restriction d'accès par caches (au moins)")
        cRow.RowAxis = False
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "CACHE_FULL"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictCacheMin", "Restriction d'accès par caches (diffusable)")
        cRow.RowAxis = False
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "CACHE_GESTION"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictCacheGestionMin", "Restriction d'accès par caches  (Gestion)")
        cRow.RowAxis = False
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "CACHE_ENQUETE"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictCacheEnqueteMin", "Restriction d'accès par caches  (Enquête)")
        cRow.RowAxis = False
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "CACHE_SUPER_ADMIN"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictCacheSuperAdminMin", "Restriction d'accès par caches  (Admin)")
        cRow.RowAxis = False
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = t.bdy("", 62547)
        cRow.LongName = Loc.GetText(Asy.IdRes, t.bdy("", 60943), t.bdy("", 63596))
        cRow.RowAxis = False
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        ' Each revision-key row, unlike the cache restriction rows, is filterable and zoomable and
        ' leaves RowAxis unset.
        cRow.FieldName = "SYS_CREV"
        cRow.LongName = Loc.GetText(Asy.IdRes, "AnaRevision", "Anályse de clefs de révision")
        cRow.GroupName = "Caractérisations"
        cRow.IsFilterable = True
        cRow.IsZoomable = True
        cPosition += 1
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "SYS_CREV_LITE"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictKeyRevMax", "Restriction d'accès par clefs de révision (au moins)")
        cRow.GroupName = "Caractérisations"
        cRow.IsFilterable = True
        cRow.IsZoomable = True
        cPosition += 1
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "SYS_CREV_FULL"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictKeyRevMin", "Restriction d'accès par clefs de révision (diffusable)")
        cRow.GroupName = "Caractérisations"
        ' Incrementing before or after the flag assignments makes no difference; only the value
        ' given to Position matters.
        cPosition += 1
        cRow.IsFilterable = True
        cRow.IsZoomable = True
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "SYS_CREV_GESTION"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictKeyRevGestionMin", "Restriction d'accès par clefs de révision  (Gestion)")
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.IsFilterable = True
        cRow.IsZoomable = True
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "SYS_CREV_INIT"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictKeyRevInit", "Restriction d'accès par clefs de révision  (Init)")
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.IsFilterable = True
        cRow.IsZoomable = True
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "SYS_CREV_ENQUETE"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictKeyRevEnquete", "Restriction d'accès par clefs de révision  (Enquete)")
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.IsFilterable = True
        cRow.IsZoomable = True
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)

        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "SYS_CREV_SUPER_ADMIN"
        cRow.LongName = Loc.GetText(Asy.IdRes, "RestrictKeyRevSuperAdmin", "Restriction d'accès par clefs de révision  (Admin)")
        cRow.GroupName = "Caractérisations"
        cPosition += 1
        cRow.IsFilterable = True
        cRow.IsZoomable = True
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)
    End Sub
    ''' <summary>
    ''' Adds the single document category after the current highest position, using the same
    ''' numbering as f_Schema_Ajouter_Categories_Base, so calling it after that method puts the
    ''' document row last.
    ''' </summary>
    Private Sub f_Schema_Ajouter_Categories_Cv(ByRef p_dtCubeCategorie As dsCubeConfig.dtCubeCategorieDataTable)
        Dim cRow As dsCubeConfig.dtCubeCategorieRow
        Dim cPosition As Integer
        If p_dtCubeCategorie.Rows.Count = 0 Then
            cPosition = 0
        Else
            cPosition = CInt(p_dtCubeCategorie.Compute("max([Position])", ""))
        End If
        cRow = CType(p_dtCubeCategorie.NewRow, dsCubeConfig.dtCubeCategorieRow)
        cRow.FieldName = "_DOCUMENT_"
        cRow.LongName = Loc.GetText(Asy.IdRes, "Object_Document", "Document")
        cRow.GroupName = "Caractérisations"
        cRow.IsZoomable = True
        cPosition += 1
        cRow.Position = cPosition
        p_dtCubeCategorie.Rows.Add(cRow)
    End Sub

    Protected Sub f_Schema_Ajouter_Categories_Code_Stat(p_after_fieldname As String)
        ' The count of 10 passed along matches the ten entries of Parametre_Code_Stat.
        f_Schema_Ajouter_Categories_Code_Stat_xxx(p_after_fieldname, "Categorisation", 10, Me.Parametre_Code_Stat, "Autres")
    End Sub
    ''' <summary>
    ''' Removes the schema fields UDRAP_9D_V1 to UDRAP_9D_V10 when present and skips absent names.
    ''' Rows.Remove takes each row out at once rather than marking it Deleted.
    ''' </summary>
    Private Sub f_Schema_Suppression_Champs_Inutiles()
        For lngMax As Integer = 1 To 10
            Dim Row As dsCubeSchema.dtCubeChampRow = _dsCubeSchema.dtCubeChamp.FindByFieldName("UDRAP_9D_V" & lngMax)
            If Row IsNot Nothing Then
                _dsCubeSchema.dtCubeChamp.Rows.Remove(Row)
            End If
        Next
        ' AcceptChanges on the whole schema dataset commits every pending change in it, not only
        ' these removals.
        _dsCubeSchema.AcceptChanges()
    End Sub
    ''' <summary>
    ''' For each index from 1 to 10 whose label key in the environment registry is filled, adds one
    ''' list field to the cube schema, named by its index and placed after the current highest
    ''' position. Empty labels skip their index without using a position. With labels only at 2 and
    ''' 5 and a previous maximum of 40, the new fields get positions 41 and 42.
    ''' </summary>
    Private Sub f_Schema_Concatener_Categories()
        Dim NomEnv As String = t.bdy("", 60592) & _Abreviation
        Dim lngRegPosMax As Integer
        If _dsCubeSchema.dtCubeChamp.Rows.Count = 0 Then
            lngRegPosMax = 0
        Else
            lngRegPosMax = CInt(_dsCubeSchema.dtCubeChamp.Compute(t.bdy("", 62582), ""))
        End If
        For lngIter As Integer = 1 To 10
            'd'abord, on intégre les champs descriptifs contenus dans la base de registre
            Dim strUDX_INDEXX As String
            strUDX_INDEXX = NomEnv & lngIter & t.bdy("", 63293)
            Dim LibChamp As String = Registre_ReadKey_Env(strUDX_INDEXX, "", False)
            If String.IsNullOrEmpty(LibChamp) Then
                Continue For
            End If
            lngRegPosMax += 1
            Dim NewChamp As dsCubeSchema.dtCubeChampRow = _dsCubeSchema.dtCubeChamp.AddNewRow(t.bdy("", 60592) & lngIter, lngRegPosMax)
            ' When AddNewRow returns Nothing the index is skipped, but its position has already
            ' been counted.
            If NewChamp Is Nothing Then Continue For

            NewChamp.RacineCle = NomEnv & lngIter
            ' The registry label serves as the cube, list and short name alike.
            NewChamp.Cube_LongName = LibChamp
            NewChamp.List_LongName = LibChamp
            NewChamp.ShortName = LibChamp
            NewChamp.GroupName = t.bdy("", 57931)
            NewChamp.Cube_Axis = 1
            NewChamp.List_Field = True
            NewChamp.List_GridEnabled = True
            NewChamp.List_FilterEnabled = True
            strUDX_INDEXX = NomEnv & lngIter & t.bdy("", 58970)
            ' The confidential flag comes from a second key built from the same environment prefix
            ' and index.
            NewChamp.Confidentiel = CBool(Registre_ReadKey_Env(strUDX_INDEXX, t.bdy("", 59939), False))
        Next
    End Sub
#End Region

End Class
