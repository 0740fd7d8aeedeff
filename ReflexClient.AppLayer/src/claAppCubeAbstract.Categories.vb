Imports code_connecteur_t16
Imports ReflexClient.Common.dsCubeConfig
Imports ReflexClient.Common.dsCubeSchema
Imports ReflexClient.Common.dsCubeFiltre
Imports ReflexClient.Common.dsEtats
Imports ReflexClient.Common.dsCubeCorpEnCours
Imports ReflexClient.Common.dsCubeDetailEnCours

Partial Public MustInherit Class claAppCubeAbstract
   Inherits claAppRoot

   Public Parametre_Code_Stat_PF(9) As sParametrePrileza
   Public Parametre_Code_Stat_Affret(1) As sParametrePrileza

   ''' <summary>
   ''' Consulted first by Get_Libelle_Categorie: any code it contains takes its label from here,
   ''' ahead of the fixed keys and the schema.
   ''' </summary>
   Private _dicCategoriesDate As dicCubeCategorieDate

   Protected Sub f_Schema_Ajouter_Categories_Code_Stat_PF(ByVal p_after_fieldname As String)
      f_Schema_Ajouter_Categories_Code_Stat_xxx(p_after_fieldname, Libelle_Code_Stat_PF, _
         10, Parametre_Code_Stat_PF, Libelle_Code_Stat)
   End Sub
   Protected Sub f_Schema_Ajouter_Categories_Code_Stat_Affret(ByVal p_after_fieldname As String)
      f_Schema_Ajouter_Categories_Code_Stat_xxx(p_after_fieldname, Libelle_Code_Stat_Affret, _
         2, Parametre_Code_Stat_Affret, Libelle_Code_Stat)
   End Sub

   ''' <summary>
   ''' Inserts a code field and a label field for each statistic-code parameter, from 1 to
   ''' p_NbParametres, placed after p_after_fieldname. For example, if the anchor field has Position
   ''' 12, parameter 1 takes 13 and 14, parameter 2 takes 15 and 16, and so on.
   ''' </summary>
   Protected Sub f_Schema_Ajouter_Categories_Code_Stat_xxx(ByVal p_after_fieldname As String, _
      ByVal p_nom_param As String, ByVal p_NbParametres As Integer, ByVal p_Parametre() As sParametrePrileza, _
      ByVal p_nom_groupe As String)
      Dim r_after As dtCubeChampRow
      Dim position_depart As Integer

      r_after = _dsCubeSchema.dtCubeChamp.FindByFieldName(p_after_fieldname)

      ' When the anchor field is not in the schema, the new fields go after the current value of
      ' the Compute expression, or after 0 when the table is empty, so parameter 1 then starts at
      ' Position 1.
      If r_after Is Nothing Then
         If _dsCubeSchema.dtCubeChamp.Rows.Count = 0 Then
            position_depart = 0
         Else
            position_depart = CInt(_dsCubeSchema.dtCubeChamp.Compute(c_Cube_SchemaChamp_Max_Position, ""))
         End If
      Else
         position_depart = r_after.Position
      End If
      position_depart += 1
      For i_param As Integer = 1 To p_NbParametres
         f_Schema_Ajouter_Categories_Code_Stat_xxx_i(i_param, position_depart, p_nom_param, p_Parametre, p_nom_groupe)
         ' The position advances by 2 even when the parameter is inactive and nothing is added, so
         ' each parameter number keeps a fixed pair of slots. For example, with parameter 2
         ' inactive, parameter 3 still lands at start+4 and start+5.
         position_depart += 2
      Next
   End Sub

   ''' <summary>
   ''' Ajouter au schéma les deux catégories (code, puis libellé) du paramètre de code statistique n° p_i s'il est actif.
   ''' </summary>
   Private Sub f_Schema_Ajouter_Categories_Code_Stat_xxx_i(ByVal p_i As Integer, ByVal p_Position As Integer, _
      ByVal p_nom_param As String, ByVal p_Parametre() As sParametrePrileza, ByVal p_nom_groupe As String)
      ' No fields are added when there is no parameter array, when the number is past the end of
      ' the array (for example p_i = 3 with the two-slot array), or when the parameter is not
      ' Actif.
      If p_Parametre Is Nothing OrElse p_i > p_Parametre.Length OrElse Not p_Parametre(p_i - 1).Actif Then Exit Sub
      ' Field names are built from the parameter name and the 1-based number. With a parameter
      ' name "Stat" and p_i = 3, the fields would be "Stat_3" and "Stat_3_Libelle".
      Dim l_Code As String = p_nom_param & "_" & p_i.ToString
      Dim r_Code As dtCubeChampRow = _dsCubeSchema.dtCubeChamp.AddNewRow(l_Code, p_Position)
      ' When AddNewRow gives no row for the code field, the label field is not created either, and
      ' the column is not renamed.
      If r_Code Is Nothing Then Exit Sub
      Dim r_Libelle As dtCubeChampRow = _dsCubeSchema.dtCubeChamp.AddNewRow(l_Code & "_Libelle", p_Position + 1)
      For Each r As dtCubeChampRow In New dtCubeChampRow() {r_Code, r_Libelle}
         ' The label row can be Nothing while the code row exists, so each row is checked before
         ' its flags are set.
         If r Is Nothing Then Continue For
         r.GroupName = p_nom_groupe
         r.Cube_Axis = eCubeChampAxis.Categories
         r.List_Field = True
         r.List_GridEnabled = True
         r.List_FilterEnabled = True
      Next
      ' This link must be set before the call below: f_Activer_ou_Desactiver_Colonne renames the
      ' label field only when Cube_DisplayFieldName is filled in.
      r_Code.Cube_DisplayFieldName = l_Code & "_Libelle"
      ' The code field and the label field take the parameter's own Libelle. The label field gets
      ' the _Text_Libelle prefix and the separator in front of it.
      f_Activer_ou_Desactiver_Colonne(l_Code, p_Parametre(p_i - 1).Libelle, True)
   End Sub

   Public Function Get_Libelle_Categorie(ByVal p_code As String) As String

      Return Get_Libelle_Categorie(p_code, False, False)
   End Function
   Public Function Get_Libelle_Categorie_Condense(ByVal p_code As String) As String
      ' Takes the plain label, then shortens the currency wording in both of its spellings.
      Return Get_Libelle_Categorie(p_code, False, False).Replace("E.U.R.", "E.U.").Replace("euros", "E.U.")
   End Function
   Public Function Get_Libelle_Categorie_Court(ByVal p_code As String) As String
      ' Asks for the short form, then trims the prefix. The dotted pattern is replaced first:
      ' "Stat. Prest. F. 2" gives "Stat. 2", whereas doing the undotted one first would leave
      ' "Stat.. 2".
      Return Get_Libelle_Categorie(p_code, True, False).Replace("Stat. Prest. F.", "Stat.").Replace("Stat. Prest. F", "Stat.")
   End Function
   Public Function Get_Libelle_Categorie_Singulier(ByVal p_code As String) As String
      ' Both capitalisations are mapped to the lower-case "euro".
      Return Get_Libelle_Categorie(p_code, False, True).Replace("euros", "euro").Replace("Euros", "euro")
   End Function
   ''' <summary>
   ''' Looks up the label in this order: the date-category dictionary, then the fixed keys below,
   ''' then the schema field's long name, then the field name, and finally the code itself when no
   ''' schema field matches.
   ''' </summary>
   Private Function Get_Libelle_Categorie(ByVal p_code As String, ByVal p_court As Boolean, ByVal p_plur As Boolean) As String
      Dim r As dtCubeChampRow
      If _dicCategoriesDate.ContainsKey(p_code) Then
         ' The last argument is True only when _Exercice_Mois is 0.
         Return _dicCategoriesDate.Get_Libelle(p_code, p_court, p_plur, _Exercice_Mois = 0)
      End If
      ' The fixed keys are matched against the upper-cased code, so "Translate.Division" and
      ' "TRANSLATE.DIVISION" give the same label. The constant cases are compared with this
      ' upper-cased value too.
      Dim key As String = p_code.ToUpper
      Select Case key
         Case "TRANSLATE.DIVISION"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Division")
         Case "TRANSLATE.DEPARTEMENT"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Département")
         Case "TRANSLATE.SERVICE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Service")
         Case "TRANSLATE.GROUPE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Groupe")

         Case "CUBE.CRITERES.CATCLI"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Critères Catégorie Client **")

         Case "TRANSLATE.AGENCEEXP"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Base Expéditrice")
         Case "TRANSLATE.AGENCEDEST"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Base Destinatrice")
         Case "TRANSLATE.MODE_LOGISTIQUE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Mode Logistique")

         Case "TRANSLATE.AFFRETEMENT_SSPT"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Sous-traitance")
         Case "TRANSLATE.AFFRETEMENT_INT"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Stockage interne")
         Case "TRANSLATE.AFFRETEMENT_EXT"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Stockage externe")

         Case "DETAIL.GRILLEEX.NUM"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Numéro Grille")
         Case "CODE_STATISTIQUE_AFFRETEMENT.PREF"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Code statistique Affretement")
         Case "CODE_STATISTIQUE_PRESTATION_FRAIS.PREF"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Code statistique Prestation de frais")
         Case "TRANSLATE.AFFRET.UNAUTRE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Affretement")

         Case "TRANSLATE.ENTREPTE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Entrepot")
         Case "TYPE_FICHIER"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Type Fichier")
         Case "CUBE.CRITERES.COMPLCLI"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Complément Client")

         Case "TRANSLATE.CODEREGIOND"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Code Région D")
         Case "CUBE.FACTURENUM"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Numéro de Facture")
         Case "TRANSLATE.COMMANDENUM"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Numéro de Commande")

         Case "CATEGORIETVA"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Catégorie TVA")
         Case "TRANSLATE.CODEREGIONE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Code Région E")
         Case "VALEUR_PRIV1"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Valeur Temperature Privée 1")

         Case "REFERENCERFACT"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Reference Rfact")
         Case "TRANSLATE.CATEGORIEGRILLE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Catégorie Grille")

         Case "TRANSLATE.DEST"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Destinataire")
         Case "TRANSLATE.DEVISE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Devise")

         Case "MODE.EXP.SELECT"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Mode d'expédition")
         Case "TRANSLATE.MOTIFGRILLE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Motif grille")

         Case "TRANSLATE.CODEREGIONA"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Code Région A")
         Case "TRANSLATE.UNITETUVEE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Unité Tuvée")

         Case "COMPARATIF.PREF"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Comparatif Tarifaire")
         Case "CODE_MOTIF_AJOUT"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Code Motif")
         Case "BOOL_RAPPELNTRT"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Ntrt fixée")

         Case "NATUREDEVISE_LIB3"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Libellé Nature Devise")
         Case "CODE_CLIENT_FACTURE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Code client facturé")
         Case "MAIL_CONTACT_PRESTA"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Mail de contact prestataire")

         Case "CODEACCRE_TXT4"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Libellé Code accre")
         Case "AFFRETEMENT_LIB4"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Libellé Affrètement")

         Case "TYPENATUREDEVISE_TXT1"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Libellé Type + Nature Devise")
         Case "CODEGRILLE_LIB4"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Libellé code grille")

         Case "CODEACCRE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Code accre")

         Case c_Cube_Mode_Select_CORP_FACT_Libelle_Prestation_Frais
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Prestation facturée")

         Case "FICHIERPOINT"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Fichier point")

         Case "CODEGRILLE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Code Grille")

         Case "CODE_CAUSE_PENALITE"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Code Cause Pénalité")
         Case CST_Cube_CORPENCOURS_Champs_NatureDevise_Pays
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Nature Pays")
         Case CST_Cube_CORPENCOURS_Champs_NatureDevise_Monnaie
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Nature Monnaie")
         Case "DATEENVOIFACT"
            Return Loc.GetText(Asy.IdRes, cst_Amc_Chrg, "Date envoi facture")

      End Select
      ' The schema lookup uses the code as passed, not the upper-cased key.
      r = _dsCubeSchema.dtCubeChamp.FindByFieldName(p_code)
      If r Is Nothing Then
         Return p_code
      Else
         ' The string length is used as a condition, so any non-empty long name counts as True and
         ' is passed through Mesure_Remplacer_MotsCles_Nom.
         If r.Cube_LongName.Length Then
            Return Mesure_Remplacer_MotsCles_Nom(r.Cube_LongName)
         Else
            Return r.FieldName
         End If
      End If
   End Function

#Region " DsCubeConfig "
   ''' <summary>
   ''' Builds a new, detached measure table from the schema fields whose hidden type column is 2, in
   ''' the sort order of the view. Each measure row copies the schema attributes of one field.
   ''' </summary>
   Public Function Get_table_Mesure(ByVal p_Avec_Mesures_Calc_Generiques As Boolean) As dtCubeMesureDataTable
      Dim r As dtCubeMesureRow
      Dim dv As DataView
      Dim rChamp As dtCubeChampRow
      Dim t As New dtCubeMesureDataTable
      dv = New DataView(_dsCubeSchema.dtCubeChamp)
      dv.RowFilter = c_Cube_HiddenChamp_Type & "=2" ' mesure
      dv.Sort = c_Cube_SchemaChamp_Schema_order_Filtre_ShortName
      For Each drv As DataRowView In dv
         rChamp = CType(drv.Row, dtCubeChampRow)
         With rChamp
            r = CType(t.NewRow, dtCubeMesureRow)
            r.External = rChamp.External
            r.MeasureName = rChamp.ShortName
            r.LongName = .Cube_LongName
            r.SQLSelect = rChamp.Cube_SQLSelect
            r.GroupName = rChamp.GroupName
            r.Colorization = rChamp.Cube_Colorization
            r.OperandB = rChamp.Cube_OperandB
            r.Operat = rChamp.Cube_Operat
            r.id_Style = rChamp.Cube_MeasureStyle
            r.Expression = rChamp.Cube_Expression
            ' OperandCumExists is True only when an operator is set and nz of at least one of the
            ' two operands is True. A missing operator always gives False, whatever the operands
            ' are.
            If Not String.IsNullOrEmpty(rChamp.Cube_Operat) Then
               If nz(rChamp.Cube_OperandA) = False _
               AndAlso nz(rChamp.Cube_OperandB) = False Then
                  r.OperandCumExists = False
               Else
                  r.OperandCumExists = True
               End If
            Else
               r.OperandCumExists = False
            End If
            r.OperandA = rChamp.Cube_OperandA
            r.SchemaLongName = rChamp.Cube_LongName
            r.FieldName = .FieldName
            r.DecimalDigits = rChamp.Cube_DecimalDigits
            r.SchemaShortName = rChamp.ShortName
            r.Standard = rChamp.Standard
            r.PositionDispo = rChamp.Position
         End With
         ' Fields named "Mesure..." or "In_..." are generic. They are kept when the caller asks
         ' for generic calculated measures, or when they have no operator. For example, "Mesure05"
         ' with operator "+" is dropped when p_Avec_Mesures_Calc_Generiques is False, while
         ' "In_Poids" with no operator is always kept.
         If (r.FieldName.StartsWith("Mesure")) OrElse (r.FieldName.StartsWith("In_")) Then
            r.Generic = True
            If (p_Avec_Mesures_Calc_Generiques = True) OrElse _
            (String.IsNullOrEmpty(rChamp.Cube_Operat)) Then
               t.Rows.Add(r)
            End If
         Else
            r.Generic = False
            ' Non-generic measures are added whether or not they have an operator.
            t.Rows.Add(r)
         End If
      Next
      ' Marks every added row as Unchanged, so the caller receives a table with no pending
      ' insertions.
      t.AcceptChanges()
      Return t
   End Function
#End Region

End Class
