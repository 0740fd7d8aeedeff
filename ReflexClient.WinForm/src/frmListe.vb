Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexClient.Language
Imports ClosedXML.Excel


Imports System.ComponentModel
Imports CalreVo.Controls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmListe
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'Accesseur de PrintDocument1.

    'Accesseur de ts_Actions.

    'Accesseur de btn_ts_Actions_Nouveau.

    'Accesseur de btn_ts_Actions_Ouvrir.

    'Accesseur de btn_ts_Actions_Enregistrer.

    'Accesseur de ts_Actions_Sep1.

    'Accesseur de btn_ts_Actions_Apercu.

    'Accesseur de btn_ts_Actions_Imprimer.

    'Accesseur de ts_Actions_Sep2.

    'Accesseur de btn_ts_Actions_Calculer.

    'Accesseur de mnu_Main.

    'Accesseur de mnut_Fichier.

    'Accesseur de mnu_Nouveau.

    'Accesseur de mnu_Enregistrer.

    'Accesseur de mnu_Sep2.

    'Accesseur de mnu_ExportTableur.

    'Accesseur de mnu_Sep3.

    'Accesseur de mnu_ConfigImpression.

    'Accesseur de mnu_Apercu.

    'Accesseur de mnu_Imprimer.

    'Accesseur de mnu_Sep1.

    'Accesseur de mnu_Quitter.

    'Accesseur de mnut_Liste.

    'Accesseur de mnu_ListeAfficher.

    'Accesseur de Statusbar.

    'Accesseur de bar_Status_Msg.

    'Accesseur de ongr_Liste.

    'Accesseur de ong_Criteres.

    'Accesseur de ong_CriteresAvances.

    'Accesseur de ong_Options.

    'Accesseur de ong_Resultat.

    'Accesseur de grs_Liste.

    'Accesseur de grf_Liste.

    'Accesseur de gri_Liste.

    'Accesseur de OpenFileDialog1.

    'Accesseur de SaveFileDialog1.

    'Accesseur de txt_Filtre9.

    'Accesseur de txt_Filtre8.

    'Accesseur de txt_Filtre7.

    'Accesseur de txt_Filtre6.

    'Accesseur de txt_Filtre5.

    'Accesseur de txt_Filtre4.

    'Accesseur de txt_Filtre3.

    'Accesseur de txt_Filtre2.

    'Accesseur de txt_Filtre1.

    'Accesseur de box_Tri.

    'Accesseur de box_Impression.

    'Accesseur de VsLine2.

    'Accesseur de cbo_sort2.

    'Accesseur de cbo_sort1.

    'Accesseur de cbo_sort0.

    'Accesseur de pan_SortSens2.

    'Accesseur de rad_SortDesc2.

    'Accesseur de rad_SortAsc2.

    'Accesseur de pan_SortSens1.

    'Accesseur de rad_SortDesc1.

    'Accesseur de rad_SortAsc1.

    'Accesseur de pan_SortSens0.

    'Accesseur de rad_SortDesc0.

    'Accesseur de rad_SortAsc0.

    'Accesseur de cbo_PageBreak.

    'Accesseur de chk_BreakSumPrinted.

    'Accesseur de chk_PageBreak.

    'Accesseur de chk_ReportSumPrinted.

    'Accesseur de Label3.

    'Accesseur de VsLine4.

    'Accesseur de Label2.

    'Accesseur de VsLine3.

    'Accesseur de Label1.

    'Accesseur de txt_Filtre0.

    'Accesseur de box_FiltreTemporel.

    'Accesseur de cbo_AxeTemporel.

    'Accesseur de rad_AxeTemporel_Plage.

    'Accesseur de rad_AxeTemporel_cbo.

    'Accesseur de rad_AxeTemporel_Tout.

    'Accesseur de dat_AxeTemporel_au.

    'Accesseur de dat_AxeTemporel_du.

    'Accesseur de box_Selection.

    'Accesseur de txt_Select0.

    'Accesseur de txt_Select9.

    'Accesseur de txt_Select8.

    'Accesseur de txt_Select7.

    'Accesseur de txt_Select6.

    'Accesseur de txt_Select5.

    'Accesseur de txt_Select4.

    'Accesseur de txt_Select3.

    'Accesseur de txt_Select2.

    'Accesseur de txt_Select1.

    'Accesseur de chk_Clients.

    'Accesseur de chk_Prospects.

    'Accesseur de chk_Suspects.

    'Accesseur de lbl_Uniquement.

    'Accesseur de line_Uniquement.

    'Accesseur de chk_InclureAnnule.

    'Accesseur de lbl_options.

    'Accesseur de line_options.

    'Accesseur de mnu_Ouvrir.

    'Accesseur de mnu_EnregistrerSous.

    'Accesseur de box_FiltreRestriction.

    'Accesseur de txt_FiltreCommerciauxAcheteurs.

    'Accesseur de pan_Selection_TypeRelation.

    'Accesseur de pan_Selection_Options.

    'Accesseur de chk_Concurrents.

    'Accesseur de chk_Partenaires.

    'Accesseur de chk_Fournisseurs.

    'Accesseur de ToolStripSeparator1.

    'Accesseur de btn_ts_Actions_Publi.

    'Accesseur de ong_Publipostage.

    'Accesseur de box_Publipostage.

    'Accesseur de chk_ActiverPublipostage.

    'Accesseur de lbl_Publi1.

    'Accesseur de lbl_Publi1desc.

    'Accesseur de lbl_Publi2.

    'Accesseur de lbl_Publi5.

    'Accesseur de lbl_Publi4.

    'Accesseur de lbl_Publi3.

    'Accesseur de lbl_Publi5desc.

    'Accesseur de lbl_Publi4desc.

    'Accesseur de lbl_Publi3desc.

    'Accesseur de lbl_Publi2desc.

    'Accesseur de btn_Publi_1Word.

    'Accesseur de txt_ModelePublipostage.

    'Accesseur de btn_Publi_3Actualiser.

    'Accesseur de btn_Publi_2Word.

    'Accesseur de chk_ActuAutoPublipostage.

    'Accesseur de btn_Publi_5Generer.

    'Accesseur de btn_Publi_4Word.

    'Accesseur de Pan_MessageAttente.

    'Accesseur de lbl_MessageAttente.

    'Accesseur de pan_Selection_Action.

    'Accesseur de Label4.

    'Accesseur de VsLine1.

    'Accesseur de chk_Action_Clients.

    'Accesseur de chk_Action_Concurrents.

    'Accesseur de chk_Action_Partenaires.

    'Accesseur de chk_Action_Fournisseurs.

    'Accesseur de chk_Action_Suspects.

    'Accesseur de chk_Action_Prospects.

    'Accesseur de Label5.

    'Accesseur de PictureBox10.

    'Accesseur de PictureBox9.

    'Accesseur de PictureBox8.

    'Accesseur de PictureBox7.

    'Accesseur de PictureBox1.

    'Accesseur de chk_FiltreAction_Famille1.

    'Accesseur de chk_FiltreAction_Etat3.

    'Accesseur de chk_FiltreAction_Etat2.

    'Accesseur de chk_FiltreAction_Etat1.

    'Accesseur de chk_FiltreAction_Etat0.

    'Accesseur de PictureBox6.

    'Accesseur de PictureBox5.

    'Accesseur de PictureBox4.

    'Accesseur de chk_FiltreAction_Famille4.

    'Accesseur de chk_FiltreAction_Famille5.

    'Accesseur de Label6.

    'Accesseur de chk_FiltreAction_Famille6.

    'Accesseur de PictureBox2.

    'Accesseur de PictureBox3.

    'Accesseur de chk_FiltreAction_Famille3.

    'Accesseur de Label7.

    'Accesseur de chk_FiltreAction_Famille2.

    'Accesseur de chk_FiltreAction_Retard.

    'Accesseur de dat_DateAction_du.

    'Accesseur de dat_DateEcheanceAction_du.

    'Accesseur de dat_DateEcheanceAction_au.

    'Accesseur de dat_DateAction_au.

    'Accesseur de lbl_FiltrePeriodeComplet.

    'Accesseur de cbo_AxeTemporel_Periode.

    'Accesseur de lbl_FiltreNbPeriodes.

    'Accesseur de chk_AxeTemporel_PeriodeEnCours.

    'Accesseur de upd_AxeTemporel_NbPeriodes.

    'Accesseur de iml_Textbox.

    'Accesseur de pan_Selection_Devis.

    'Accesseur de lbl_Selection_Devis_Uniquement.

    'Accesseur de VsLine5.

    'Accesseur de chk_FiltreDevis_Accepte.

    'Accesseur de chk_FiltreDevis_Representatif.

    'Accesseur de chk_FiltreDevis_Renouvellement.

    'Accesseur de grp_Selection_Commande.

    'Accesseur de chk_Cde_Autre.

    'Accesseur de chk_Cde_commerciale.

    'Accesseur de chk_Cde_production.

    'Accesseur de btn_FiltreAvance.

    'Accesseur de mnu_Renommer.

    'Accesseur de grp_Selection_PrixRevient.

    'Accesseur de chk_Cde_dossier_clos.

    'Accesseur de chk_Cde_dossier_histo.

    'Accesseur de pan_Selection_Contact.

    'Accesseur de chk_FiltreContact_Principal_Etablis.

    'Accesseur de chk_FiltreContact_Principal.

    'Accesseur de chk_FiltreContact_Signataires.

    'Accesseur de chk_FiltreContact_Decideurs.

    'Accesseur de pan_Selection_Opport.

    'Accesseur de Label8.

    'Accesseur de VsLine6.

    'Accesseur de dat_Opport_Signature_Au.

    'Accesseur de dat_Opport_Signature_Du.

    'Accesseur de cbo_Opport_Etape.
    Friend WithEvents cbo_Opport_Etape As CalreVo.Controls.VSComboBox

    'Accesseur de lbl_OpportPriorite.
    Friend WithEvents lbl_OpportPriorite As System.Windows.Forms.Label

    'Accesseur de chk_FiltreOpport_Bas.
    Friend WithEvents chk_FiltreOpport_Bas As System.Windows.Forms.CheckBox

    'Accesseur de chk_FiltreOpport_Cloture.
    Friend WithEvents chk_FiltreOpport_Cloture As System.Windows.Forms.CheckBox

    'Accesseur de chk_FiltreOpport_Haut.
    Friend WithEvents chk_FiltreOpport_Haut As System.Windows.Forms.CheckBox

    'Accesseur de chk_FiltreOpport_Normal.
    Friend WithEvents chk_FiltreOpport_Normal As System.Windows.Forms.CheckBox

    'Accesseur de dat_Opport_Creation_Au.
    Friend WithEvents dat_Opport_Creation_Au As CalreVo.Controls.VSDateTimeBox

    'Accesseur de dat_Opport_Creation_Du.
    Friend WithEvents dat_Opport_Creation_Du As CalreVo.Controls.VSDateTimeBox

    'Accesseur de chk_Sans_Societe.
    Friend WithEvents chk_Sans_Societe As System.Windows.Forms.CheckBox

    'Accesseur de chk_Action_Sans_Societe.
    Friend WithEvents chk_Action_Sans_Societe As System.Windows.Forms.CheckBox

    'Accesseur de Label9.
    Friend WithEvents Label9 As System.Windows.Forms.Label

    'Accesseur de VsLine7.
    Friend WithEvents VsLine7 As CalreVo.Controls.VSLine

    'Accesseur de lbl_Opport_0.
    Friend WithEvents lbl_Opport_0 As System.Windows.Forms.Label

    'Accesseur de lbl_Opport_50.
    Friend WithEvents lbl_Opport_50 As System.Windows.Forms.Label

    'Accesseur de trk_Opport_Probabilite.
    Friend WithEvents trk_Opport_Probabilite As System.Windows.Forms.TrackBar

    'Accesseur de lbl_Opport_100.
    Friend WithEvents lbl_Opport_100 As System.Windows.Forms.Label

    'Accesseur de lbl_Opport_Probabilite.
    Friend WithEvents lbl_Opport_Probabilite As System.Windows.Forms.Label

    'Accesseur de btn_ts_Actions_GeoLoc.
    Friend WithEvents btn_ts_Actions_GeoLoc As System.Windows.Forms.ToolStripSplitButton

    'Accesseur de btn_ts_Actions_GeoLoc_SocEtab.
    Friend WithEvents btn_ts_Actions_GeoLoc_SocEtab As System.Windows.Forms.ToolStripMenuItem

    'Accesseur de btn_ts_Actions_GeoLoc_Soc.
    Friend WithEvents btn_ts_Actions_GeoLoc_Soc As System.Windows.Forms.ToolStripMenuItem

    'Accesseur de btn_ts_Actions_Export.
    Friend WithEvents btn_ts_Actions_Export As System.Windows.Forms.ToolStripSplitButton

    'Accesseur de pan_Selection_Achat.
    Friend WithEvents pan_Selection_Achat As System.Windows.Forms.Panel

    'Accesseur de grp_Selection_Achat.
    Friend WithEvents grp_Selection_Achat As System.Windows.Forms.GroupBox

    'Accesseur de rad_Achat_Tout.
    Friend WithEvents rad_Achat_Tout As System.Windows.Forms.RadioButton

    'Accesseur de rad_Achat_Reception.
    Friend WithEvents rad_Achat_Reception As System.Windows.Forms.RadioButton

    'Accesseur de rad_Achat_Commande.
    Friend WithEvents rad_Achat_Commande As System.Windows.Forms.RadioButton

    'Accesseur de pan_Selection_Affretement.
    Friend WithEvents pan_Selection_Affretement As System.Windows.Forms.Panel

    'Accesseur de Label10.
    Friend WithEvents Label10 As System.Windows.Forms.Label

    'Accesseur de VsLine8.
    Friend WithEvents VsLine8 As CalreVo.Controls.VSLine

    'Accesseur de chk_Aff_Definitif.
    Friend WithEvents chk_Aff_Definitif As System.Windows.Forms.CheckBox

    'Accesseur de bar_Status_Id.
    Friend WithEvents bar_Status_Id As System.Windows.Forms.ToolStripStatusLabel

#Region " Déclarations "


#Region " CONSTANTES "

    ''' <summary>
    ''' Format number 3 for the configuration file. It is a constant. The value held for a given
    ''' list goes in _Version_Fichier, a separate field that is 0 until assigned.
    ''' </summary>
    Private Const _ctVersionFichier As Integer = 3

    'Fichier de configuration
    Private Const _ctSection_Document As String = "DOCUMENT"
    ''' <summary>
    ''' Section names of the configuration file. The string itself is the key, so a file written
    ''' with an old name is not matched under a new one.
    ''' </summary>
    Private Const _ctSection_ListeChamps As String = "CHAMPS"
    Private Const _ctSection_Criteres As String = "CRITERES"
    Private Const _ctSection_Selection As String = "SELECTION"
    Private Const _ctSection_Filtres As String = "FILTRAGE"
    Private Const _ctSection_Options As String = "OPTIONS"
    Private Const _ctSection_Publipostage As String = "PUBLIPOSTAGE"

    ''' <summary>
    ''' Key names for the advanced filter flag and its text. The literal string is the key, so
    ''' renaming one stops a lookup by the old name from matching a value written under it.
    ''' </summary>
    Private Const _ctKeyActiverComplementSQL As String = "ActiverFiltreAvance"
    Private Const _ctKeyFiltreComplementSQL As String = "FiltreAvance"

    'Fichier de configuration
    Private Const _ctKeyAgendaHorizonDebut As String = "HorizonDebut"
    ''' <summary>
    ''' Key names in the configuration file. As with the section names, the string itself is the
    ''' key.
    ''' </summary>
    Private Const _ctKeyAgendaHorizonFin As String = "HorizonFin"
    Private Const _ctKeyGranularite As String = "Granularite"


    'Nombre max de filtres dans les colonnes
    Private Const _ctMaxFiltre As Integer = 9

#End Region

#Region " ATTRIBUTS "

    ''' <summary>
    ''' Shared, so a single reference serves every frmListe in the process. Assigning a new form
    ''' here replaces the one any other code reads through this field.
    ''' </summary>
    Private Shared s_DefInstance As frmListe

#Region " Messages d'erreurs "


#End Region

#Region " Identifiant Requete "


    'Lancement depuis la fiche société
    'Lancement depuis la fiche contact

    'Identifiant du modèle/configuration de liste

#End Region

    ' Pour la page de saisie des critères.

    Private _oBag As claBag

    'Moteur d'acces objet metier
    Dim _oLocal As CalreVo.Kernel.ClaLocalisation
    Private _oBaseCliente As claAppLayer
    Private _oUser As claWinUser
    Private _oAppXmldoc As ReflexClient.AppLayer.claAppXmldoc
    Private _ds_DetailDoc As dsXmldoc0
    Private row_DetailDoc As dsXmldoc0.crmd_xmldocRow

    'Application Reflex pour la manipulation de la BD
    Private _App_Cube As claAppCubeAbstract
    Private _App_Societe As claAppSociete
    Private _App_Contact As claAppContact
    Private _App_Opport As claAppOpport

    ' Requete multicriteres
    Private _iListeParam As IAppListeParam
    Private _ds_Liste As DataSet
    ''' <summary>
    ''' A DataView sorts and filters over its table without removing rows. Rows hidden by its
    ''' RowFilter are still in _ds_Liste, so a count or total taken from the table rather than the
    ''' view includes them.
    ''' </summary>
    Private _dv_Liste As DataView
    Private _dt_ChampRef As dsListeConfig.dtListeChampDataTable
    ''' <summary>
    ''' Like _dv_Liste, this view hides rows without deleting them from the table it reads.
    ''' </summary>
    Private _dv_ChampSelect As DataView
    ''' <summary>
    ''' Public, so code outside the form can read this table and also replace it.
    ''' </summary>
    Public _dt_Groupe As dsListeConfig.dtListeGroupeDataTable
    Private _dt_AxeTemporel As dsCubeConfig.dtCubeAxeTemporelDataTable
    Private _dt_PageBreak As DataTable
    'Resultat de la requete
    Public ds_ListeSociete As dsSociete1

    Private _Titre_Liste As String
    Private _Alias_Table As String

    Private _dicTypeExportFichier As dicTypeExportFichier

    ''' <summary>
    ''' _Version_Fichier and _Id_doc are 0 and _Nom_Liste is Nothing until assigned.
    ''' _Version_Fichier is separate from the constant _ctVersionFichier.
    ''' </summary>
    Private _Version_Fichier As Integer
    Private _Nom_Liste As String
    Private _Id_doc As Integer

    'Contrôle de saisie
    Private _oXmlManager As CalreVo.Kernel.claXmlIniManager
    Private _oControlXML As claWinControlXML
    Private _oWinPrint As claWinPrint


    ''' <summary>
    ''' Enum field, value 0 until assigned.
    ''' </summary>
    Private _ModeSaisie As eModeSaisie

    ' Représente les facteurs de mise à l'échelle utilisés pour impression de la grille.

    Private _frmAttente As frmSynchro

    'Thread d'attente de requete


#End Region

#End Region

End Class
