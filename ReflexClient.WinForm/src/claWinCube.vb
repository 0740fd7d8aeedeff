' Binds one cube form to its stored model record. It can reset the form to a blank model, load a
' record by id and save the form back as an insert or an update. Loading checks the record's
' version, deserialises its XML into a claCubeDoc, then pushes that document into the form
' controls. Saving pulls control state into the document, serialises it and writes the row. _oDoc
' and row_DetailDoc hold the current model and its dataset row, so
' Fichier_Initialiser_Tableau_Vide or Base_Ouvrir_Document must run before any save, reload or
' permission check. After an open or a first save, WPF listeners are told through the shared
' messenger.
Imports System.ComponentModel
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports CalreVo.Controls
Imports ReflexCube
Imports ReflexClient.WinForm.claWinCubeConvert_v3_v4
Imports ReflexClient.WinForm.frmCube

Imports CalreVo.Kernel

Partial Public Class claWinCube

#Region "Variables Membres"

    Private _frmCube As frmCube
    Private _frmAttente As frmSynchro
    ''' <summary>
    ''' Taken from the form's own _oCube in the constructor, so the form must have built its cube
    ''' control before this class is created.
    ''' </summary>
    Private _oCube As VSCube
    ''' <summary>
    ''' Supplies the cube type, the cube info (title, default time field and measure) and receives
    ''' the default measure name during a blank reset.
    ''' </summary>
    Private _App_Cube As claAppCubeAbstract


    Private _DateTimeInfo As Globalization.DateTimeFormatInfo

    Private _oBag As ReflexClient.Common.claBag
    Private _oLocal As ClaLocalisation
    Private _oBaseCliente As ClaAppLayer
    Private _oAppXmldoc As claAppXmldoc
    Private _ds_DetailDoc As dsXmldoc0
    ''' <summary>
    ''' The single row of _ds_DetailDoc for the model being edited. It is set only by
    ''' Fichier_Initialiser_Tableau_Vide (new row) or Base_Ouvrir_Document (loaded row), and read by
    ''' saving, reloading, the permission check and the recent-documents update. Until one of those
    ''' two methods runs it is Nothing.
    ''' </summary>
    Private row_DetailDoc As dsXmldoc0.crmd_xmldocRow

    Private _oDoc As claCubeDoc
    Private _dicTypeExportFichier As dicTypeExportFichier
    Private _Export_PointDecimal As String
    Private _Export_SepMilliers As String
    Private _Nom_Tableur As String
    Private _Phase_Tableur As String
    Private _RecalculerTableau As Boolean
    Private _TableauModifie As Boolean
    Private _ModeConsultation As Boolean

    ''' <summary>
    ''' Lowest stored version Base_Ouvrir_Document accepts: a row with version 3 is rejected with
    ''' the "too old" message, while 4 or higher is loaded.
    ''' </summary>
    Const _ctVersionFichier As Integer = 4
    Const _ctSection_Document As String = "DOCUMENT"
    Const _ctSection_Tableau As String = "TABLEAU"
    Const _ctSection_Selection As String = "SELECTION"
    Const _ctSection_Graphique As String = "GRAPHIQUE"
    Const _ctSection_Configuration As String = "CONFIGURATION"
    Const _ctSection_Categories As String = "CATEGORIES"
    Const _ctSection_Mesures As String = "MESURES"
    Const _ctSection_MesuresSelect As String = "MESURESSELECT"
    Const _ctSection_Tableau_Imp As String = "TABLEAU_IMP"
    Const _ctSection_Graphique_Imp As String = "GRAPHIQUE_IMP"

#End Region
#Region "Gestion des proprietes"

    Public Property AppXmldoc() As ClaAppXmldoc
        Get
            Return Me._oAppXmldoc
        End Get
        Set(ByVal value As ClaAppXmldoc)
            Me._oAppXmldoc = value
        End Set
    End Property

    Public Property Doc As claCubeDoc
        Get
            Return Me._oDoc
        End Get
        Set(ByVal value As claCubeDoc)
            _oDoc = value
        End Set
    End Property


    Public Property frmAttente As frmSynchro
        Get
            Return Me._frmAttente
        End Get
        Set(ByVal value As frmSynchro)
            Me._frmAttente = value
        End Set
    End Property

    ''' <summary>
    ''' Set only when a model is opened, from the user's cube-modification right; a blank model
    ''' keeps the previous value (False at construction).
    ''' </summary>
    Public ReadOnly Property ModeConsultation() As Boolean
        Get
            Return Me._ModeConsultation
        End Get
    End Property

    ''' <summary>
    ''' Cleared after a blank reset, a successful open and a successful save, so it reflects only
    ''' edits made since then.
    ''' </summary>
    Public Property TableauModifie As Boolean
        Get
            Return _TableauModifie
        End Get
        Set(ByVal value As Boolean)
            _TableauModifie = value
        End Set
    End Property

    ''' <summary>
    ''' Permet de savoir si le tableau doit être recalculé avant de l'afficher.
    ''' </summary>
    Public Property RecalculerTableau As Boolean
        Get
            Return _RecalculerTableau
        End Get
        Set(ByVal value As Boolean)
            _RecalculerTableau = value
        End Set
    End Property


    Public ReadOnly Property Export_PointDecimal As String
        Get
            Return Me._Export_PointDecimal
        End Get
    End Property

    Public ReadOnly Property Export_SepMilliers As String
        Get
            Return Me._Export_SepMilliers
        End Get
    End Property
    Public Property dicTypeExportFichier() As dicTypeExportFichier
        Get
            Return Me._dicTypeExportFichier
        End Get
        Set(ByVal value As dicTypeExportFichier)
            Me._dicTypeExportFichier = value
        End Set
    End Property


#End Region
#Region "Constructeur"

    ''' <summary>
    ''' The window layer of one cube form: its cube control, its documents (models of the cube's type)
    ''' and the export formats offered.
    ''' </summary>
    Public Sub New(ByVal p_frmCube As frmCube, ByVal p_oBag As ReflexClient.Common.claBag,
                   ByVal p_oBaseCliente As ClaAppLayer, ByVal p_App_Cube As claAppCubeAbstract)
        Me._frmCube = p_frmCube
        Me._oBag = p_oBag
        Me._oLocal = p_oBag.Local
        Me._oBaseCliente = p_oBaseCliente
        Me._App_Cube = p_App_Cube
        ' The cube control reference is read once here; replacing the form's _oCube later is not
        ' seen by this class.
        Me._oCube = p_frmCube._oCube
        Me._DateTimeInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
        ' The document layer is scoped to the cube domain and this cube's type; CByte raises an
        ' OverflowException if TypeCube is outside 0 to 255.
        Me._oAppXmldoc = New claAppXmldoc(p_oBag, eDomaineDoc.Cubes, CByte(p_App_Cube.TypeCube))
        Me._ds_DetailDoc = New dsXmldoc0
        ' The two export profile flags are combined with Or, so the dictionary offers the formats
        ' of both ALL and TransfertADO.
        Me._dicTypeExportFichier = New dicTypeExportFichier(p_oBag, dicTypeExportFichier.eProfilExportFichier.ALL Or dicTypeExportFichier.eProfilExportFichier.TransfertADO)
    End Sub

#End Region
#Region "Initialiser un document vide"

    ''' <summary>
    ''' Turns the form into an unsaved new model. It creates an empty claCubeDoc and a new detail
    ''' row, resets every selection, filter and chart control to fixed defaults, then unfreezes the
    ''' form and asks for a recalculation. The new row is later saved through the insert branch of
    ''' Base_Sauvegarder_Document.
    ''' </summary>
    Public Sub Fichier_Initialiser_Tableau_Vide()

        ' Freezes the form with the Initialiser_Tableau token; the matching Formulaire_Degeler
        ' call near the end of this method uses the same token.
        Me._frmCube.Formulaire_Geler(eJetonGelFormulaire.Initialiser_Tableau)
        Me._oDoc = New claCubeDoc(Me._App_Cube.TypeCube)

        ' New_Detail_Document fills the dataset with a fresh row, and row 0 becomes the current
        ' row that later saves and permission checks use.
        Me._oAppXmldoc.New_Detail_Document(Me._ds_DetailDoc)
        Me.row_DetailDoc = Me._ds_DetailDoc.crmd_xmldoc(0)

        With Me
            Me._frmCube.Construction_RAZ()
            ._frmCube.Text = Me._App_Cube.Info.TitreCube & " - " & Me._oLocal.GetText(Asy.IdRes, "_#0545", "Nouveau modèle") & " - " & Me._oBaseCliente.Registry_Cli_Base_Description
            ._frmCube.bar_Status_Id.Text = ""


            With ._frmCube
                .tvw_Disponible.CollapseAll()

                .chk_Cde_commerciale.Checked = True
                .chk_Cde_production.Checked = False
                .chk_Cde_Autre.Checked = False
                .chk_Cde_dossier_histo.Checked = True
                .chk_Cde_dossier_clos.Checked = False
                .chk_Devis_accepte.Checked = False
                .chk_Devis_renouvellement.Checked = False
                .chk_Opport_Ouvert.Checked = True
                .chk_Opport_Gagne.Checked = True
                .chk_Opport_Perdu.Checked = False
                .chk_Opport_Abandon.Checked = False
                .cbo_Opport_Etape.SelectIndex(0)
                .trk_Opport_Probabilite.Value = 0
                .Selection_Set_Libelle_Probabilite()
                .chk_Aff_Definitif.Checked = True

                ' The bound is inclusive, so _ctMaxFiltre + 1 filter boxes are cleared; with
                ' _ctMaxFiltre = 9 that is ten boxes, indexes 0 through 9.
                For i As Integer = 0 To frmCube._ctMaxFiltre
                    ._tab_txt_Filtre(i).Tag = ""
                    ._tab_txt_Filtre(i).LabelText = ""
                    ._tab_txt_Filtre(i).BoxText = ""
                Next

                ' When the form was opened from a company record, the company filter is prefilled
                ' by id if the id is greater than -1, and by company code otherwise.
                If ._Contexte_AppelDepuisFicheSociete Then
                    If ._Contexte_IdSociete > -1 Then
                        .Selection_Remplir_FilterTextBox(selFiltres.FiltreSociete, "id_societe", ._Contexte_IdSociete.ToString())
                    Else
                        .Selection_Remplir_FilterTextBox(selFiltres.FiltreSociete, "cod_societe", ._Contexte_CodeSociete)
                    End If

                End If

                .txt_FiltreAnneeDeb.BoxText = ""
                .txt_FiltreAnneeFin.BoxText = ""
                .txt_FiltreTrimestreDeb.BoxText = ""
                .txt_FiltreTrimestreFin.BoxText = ""
                .txt_FiltreMoisDeb.BoxText = ""
                .txt_FiltreMoisFin.BoxText = ""
                .txt_FiltreSemDeb.BoxText = ""
                .txt_FiltreSemFin.BoxText = ""
                .txt_FiltreJourDeb.BoxText = ""
                .txt_FiltreJourFin.BoxText = ""
                .dat_FiltreDateDu.SetNullDate()
                .dat_FiltreDateAu.SetNullDate()

                .chk_FiltreNbPeriodes.Checked = False
                .upd_FiltreNbPeriodes.Value = 1
                .cbo_FiltreNbPeriodes.SelectedIndex = -1
                .chk_FiltrePeriodeEnCours.Checked = False
                .chk_AnneeACeJour.Checked = False
                .chk_AnneeACeJourAuto.Checked = False
                .dat_AnneeACeJour.SetNullDate()
                .rad_AnneeRef_Encours.Checked = True
                .rad_AnneeRef_Forcee.Checked = False
                .txt_AnneeRef.BoxText = ""

                'Valeurs par défaut pour l'affichage des tableaux
                Me._oDoc.ConfigTableau.AxeTemporelName = Me._App_Cube.Info.Def_Time_FieldName
                Me._oDoc.ConfigTableau.DefaultMeasure = Me._App_Cube.Info.Def_Measure_FieldName

                Me._App_Cube.NomMesureDefaut = Me._oDoc.ConfigTableau.DefaultMeasure

                'Par défaut.. l'axe de dates est l'année'
                .Construction_MAJ_Groupe_Dates_tvw_Categories()
                .Cube_Basculer_Noms_Annee_Exercice()


                Me._frmCube.Mesure_Remplacer_MotsCles_Tables()

                .tvw_Graph.SelectedNode = Nothing
                .chk_Graph_Interpol.Checked = False
                .chk_Graph_Etiquettes.Checked = True
                .chk_Graph_EtiquettesDetail.Checked = True
                .chk_Graph_Total.Checked = True

                ' Taken from the new document's chart configuration rather than fixed here, unlike
                ' the other chart check boxes.
                .chk_Graph_IgnorerAutres.Checked = Me._oDoc.ConfigGraphique.IgnorerAutres
                .chk_Graph_Groupement.Checked = True
                .chk_Graph_Pourcentages.Checked = True

                .Construction_Agencer_Pan_Construction()
                .Construction_Agencer_Pan_Selection()
                .Construction_Agencer_Pan_Temporel()

                Me._frmCube.Formulaire_Degeler(eJetonGelFormulaire.Initialiser_Tableau)
                ' TableauModifie is cleared only after every control has been reset and the
                ' recalculation requested, so the blank model starts as unmodified.
                .Formulaire_Demande_Recalcul()
                Me._TableauModifie = False
                .Formulaire_Agencer()
            End With
        End With

    End Sub
#End Region
#Region "Lecture / Ecriture Fichier"


    ''' <summary>
    ''' Starts from an empty document and a cleared construction area, then returns whatever
    ''' Base_Ouvrir_Document returns for the given id.
    ''' </summary>
    Public Function Base_Lire_Document(ByVal p_Id_xmldoc As Integer) As Boolean
        Me._oDoc = New claCubeDoc(Me._App_Cube.TypeCube)

        Me._frmCube.Construction_RAZ()

        If Not Me.Base_Ouvrir_Document(p_Id_xmldoc) Then
            Return False
        End If
        Return True
    End Function
    Public Function Fichier_Lire_Path(ByVal p_Path_Fichier As String) As Boolean

        Return True
    End Function
    Public Function Base_Recharger_Document() As Boolean


        ' The id is captured before anything else because Base_Ouvrir_Document refills
        ' _ds_DetailDoc and replaces row_DetailDoc; this needs a loaded or saved row.
        Dim id As Integer = Me.row_DetailDoc.id_xmldoc

        Me._oDoc = New claCubeDoc(Me._App_Cube.TypeCube)

        Me._frmCube.Construction_RAZ()

        If Not Me.Base_Ouvrir_Document(id) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Loads one model row into _oDoc and the form. It returns False with a message box in four
    ''' cases: the fill fails, no row comes back, the version is below _ctVersionFichier, or the XML
    ''' cannot be deserialised. Fields copied onto _oDoc before a failing step stay set, and on
    ''' success the form is laid out and marked unmodified.
    ''' </summary>
    Public Function Base_Ouvrir_Document(ByVal p_Id_xmldoc As Integer) As Boolean

        If Not Me._oAppXmldoc.Fill_Detail_Document(Me._ds_DetailDoc, p_Id_xmldoc) Then
            MsgBox(Me._oLocal.GetText(Asy.IdRes, "_#2128", "Echec à l'ouverture du modèle : ") & vbCrLf & p_Id_xmldoc & vbCrLf & Me._oAppXmldoc.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        Else
            If Me._ds_DetailDoc.crmd_xmldoc.Rows.Count = 0 Then
                MsgBox("Internal Error : Record Not Found" & vbCrLf & p_Id_xmldoc, MsgBoxStyle.Critical)
                Return False
            Else
                Me.row_DetailDoc = Me._ds_DetailDoc.crmd_xmldoc(0)

                If Me.row_DetailDoc.version < _ctVersionFichier Then
                    MsgBox(Me._oLocal.GetText(Asy.IdRes, "_#2128", "Echec à l'ouverture du modèle : ") & vbCrLf & Me._oLocal.GetText(Asy.IdRes, "_#2129", "La version du modèle (%1) est trop ancienne.", {CStr(Me.row_DetailDoc.version)}), MsgBoxStyle.Critical, "")
                    Return False
                Else
                    ' Lets pending window messages, such as repaints, run before the longer
                    ' deserialisation and control filling.
                    Application.DoEvents()
                    Me._oDoc.Id_Doc = Me.row_DetailDoc.id_xmldoc
                    Me._oDoc.Nom_Doc = Me.row_DetailDoc.lib_xmldoc

                    Me._oDoc.Version_Fichier = Me.row_DetailDoc.version

                    Me._oDoc.Serial_Data = Me.row_DetailDoc.serial_data
                    Me._oDoc.Version_data = Me.row_DetailDoc.version_data


                    ' date_maj_data may be DBNull, and the typed accessor would throw on it, so
                    ' the column is tested by name first; Date.MinValue stands for no date.
                    If Not IsDBNull(Me.row_DetailDoc(Me._ds_DetailDoc.crmd_xmldoc.date_maj_dataColumn.ColumnName)) Then
                        Me._oDoc.Date_maj_data = Me.row_DetailDoc.date_maj_data
                    Else
                        Me._oDoc.Date_maj_data = Date.MinValue
                    End If

                    ' Any exception from deserialisation is shown with the "open failed" text and
                    ' turns into a False result.
                    Try
                        Me._oDoc.XmlManager.Deserialiser(Me.row_DetailDoc.serial)
                    Catch ex As Exception
                        MsgBox(Me._oLocal.GetText(Asy.IdRes, "_#2128", "Echec à l'ouverture du modèle : ") & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                        Return False
                    End Try

                    ' Fichier_XML_Lire moves the deserialised XML into the document's parts, and
                    ' only then does Document_Lire copy those parts into the form controls.
                    Me._oDoc.Fichier_XML_Lire()
                    Me.Document_Lire()

                    ' A user without the cube-modification right opens every model in consultation
                    ' mode.
                    Me._ModeConsultation = Not Me._oBag.UserInfo.Modification_CUBE_Autorisee

                    ' Records the consultation date and publishes the opened id before the
                    ' recalculation request and the layout pass.
                    Me.Document_Recents_Basculer()
                    Me._frmCube.Formulaire_Demande_Recalcul()
                    Me._TableauModifie = False
                    Me._frmCube.Formulaire_Agencer()
                    Return True
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Publishes a selection message with one key on the crmd_xmldoc table for this cube type, on
    ''' the cube messenger context.
    ''' </summary>
    Private Sub f_Rafraichir_Liste_WPF(ByVal p_Id_Cle As Integer)
        Dim oMessage As New claMessengerSelection()
        oMessage.Id_Table = eSchemaTable.crmd_xmldoc
        oMessage.TypeCube = Me._App_Cube.TypeCube
        oMessage.ItemList.Add(p_Id_Cle)
        CalreVo.Wpf.Messenger.Default.Send(oMessage, eMessengerContext.cube)
    End Sub

    ''' <summary>
    ''' Writes the current model to the base. Control state is first copied into _oDoc, then
    ''' Fichier_XML_Sauver runs before Serialiser so the serialised text includes those changes. An
    ''' Added row is inserted, any other row is updated, and either failure shows a message and
    ''' returns False without clearing TableauModifie.
    ''' </summary>
    Public Function Base_Sauvegarder_Document() As Boolean
        Dim Res As Boolean = False
        Dim l_UpdateListeWpf As Boolean = False

        Dim oRow As dsXmldoc0.crmd_xmldocRow

        Me.Document_Sauver()
        Me._oDoc.Fichier_XML_Sauver()

        oRow = Me.row_DetailDoc
        oRow.lib_xmldoc = Me._oDoc.Nom_Doc
        oRow.version = CByte(Me._oDoc.Version_Fichier)

        ' Empty or whitespace-only data clears all three data columns and sets version_data to 0.
        ' Otherwise they are copied, and CByte throws if Version_data is above 255.
        If String.IsNullOrWhiteSpace(Me._oDoc.Serial_Data) Then
            oRow.Setserial_dataNull()
            oRow.version_data = 0
            oRow.Setdate_maj_dataNull()
        Else
            oRow.serial_data = Me._oDoc.Serial_Data
            oRow.version_data = CByte(Me._oDoc.Version_data)
            oRow.date_maj_data = Me._oDoc.Date_maj_data
        End If

        oRow.serial = Me._oDoc.XmlManager.Serialiser()
        oRow.visibilite = 1

        ' After a successful insert, AcceptChanges leaves the row Unchanged, so the next save of
        ' the same model takes the update branch. For example, the first save inserts, and a
        ' second save rewrites that row.
        If oRow.RowState = DataRowState.Added Then
            If Me._oAppXmldoc.Add_Detail_Document(Me._ds_DetailDoc) Then

                Me._ds_DetailDoc.AcceptChanges()

                ' The document id is read back from the row after the add, so the status bar shows
                ' the key the base assigned.
                Me._oDoc.Id_Doc = oRow.id_xmldoc

                Me._frmCube.bar_Status_Id.Text = Me._oLocal.GetText(Asy.IdRes, "_#2083", "Modèle") & " #" & Me._oDoc.Id_Doc
            Else
                Dim Caption As String = Me._oLocal.GetText(Asy.IdRes, "_#2084", "Création d'un modèle")
                MsgBox(Me._oLocal.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & Me._oAppXmldoc.ErrorMsg, MsgBoxStyle.Critical, Caption)
                Res = False
                Exit Function
            End If
            l_UpdateListeWpf = True
        Else
            If Me._oAppXmldoc.Update_Detail_Document(Me._ds_DetailDoc) Then
                Me._ds_DetailDoc.AcceptChanges()
            Else
                Dim Caption As String = Me._oLocal.GetText(Asy.IdRes, "_#2085", "Modification d'un modèle")
                MsgBox(Me._oLocal.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & Me._oAppXmldoc.ErrorMsg, MsgBoxStyle.Critical, Caption)
                Res = False
                Exit Function
            End If
        End If

        ' Reached only when the insert or update succeeded; it refreshes the title and status text
        ' and raises the document-list reload.
        Me._TableauModifie = False
        Me._frmCube.Text = Me._App_Cube.Info.TitreCube & " - " & Me._oDoc.Nom_Doc
        Me._frmCube.bar_Status_Msg.Text = Me._oLocal.GetText(Asy.IdRes, "_#0831", "Sauvegarde du modèle réalisée avec succès.")
        Me._frmCube.Raise_Recharger_Liste_Documents()
        Cursor.Current = Cursors.Default

        ' The WPF list is refreshed only after an insert, because an update does not add a new
        ' entry.
        If l_UpdateListeWpf Then
            f_Rafraichir_Liste_WPF(oRow.id_xmldoc)
        End If

        Return True
    End Function


    ''' <summary>
    ''' Checks the save right first. An existing model with p_avec_meme_Nom True is saved directly
    ''' under its name; a new model, or a save-as, goes through the name dialog, and cancelling it
    ''' saves nothing. The result of Base_Sauvegarder_Document is not checked, so the layout pass
    ''' runs whether the save succeeded or not.
    ''' </summary>
    Public Sub Base_Enregistrer(Optional ByVal p_avec_meme_Nom As Boolean = True)

        If Not Me.Peut_sauvegarder_modele_cube() Then
            MsgBox(Me._oLocal.GetText(Asy.IdRes, "_#2087", "Vous n'êtes pas autorisé à sauvegarder ce document"), MsgBoxStyle.Critical, "")
            Exit Sub
        End If

        'Pour le document '#nouveau', utiliser la fonction de saisie de nom de fichier
        If Not (Me._oDoc.Est_Nouveau_Document) And p_avec_meme_Nom Then

            ' Utiliser le nom du document actuel.
            Me._frmCube.bar_Status_Msg.Text = Me._oLocal.GetText(Asy.IdRes, "_#0694", "Sauvegarde en cours") & "..."
            Cursor.Current = Cursors.WaitCursor

            Application.DoEvents()
            Me.Base_Sauvegarder_Document()

            Me._frmCube.Formulaire_Agencer()

        Else
            'Lancer la procedure de sauvegarde de l'etat avec saisie
            If Me._oDoc.Est_Nouveau_Document Then
                ' A new model gets the localized "Nouveau modèle" name as the default text in the
                ' dialog.
                Me._oDoc.Nom_Doc = Me._oLocal.GetText(Asy.IdRes, "_#0545", "Nouveau modèle")
            End If

            If Me.Document_Saisie_Nom(False) Then
                Me._frmCube.Text = Me._App_Cube.Info.TitreCube & " - " & Me._oDoc.Nom_Doc
                Me._frmCube.bar_Status_Msg.Text = Me._oLocal.GetText(Asy.IdRes, "_#0694", "Sauvegarde en cours") & "..."
                Cursor.Current = Cursors.WaitCursor

                Application.DoEvents()

                Me.Base_Sauvegarder_Document()
                Me._frmCube.Formulaire_Agencer()

                Me._frmCube.BringToFront()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Asks for a new name in rename mode and saves under it. Exceptions thrown during the save are
    ''' caught and shown with "Fichier_Ecrire" as the operation name, and the form is not brought to
    ''' the front in that case.
    ''' </summary>
    Public Sub Base_Renommer_En_Saisie()
        Dim p As String = Me._oDoc.Path_Fichier_Doc
        Dim Caption As String = Me._oLocal.GetText(Asy.IdRes, "_#0790", "Renommer le modèle")

        If Me.Document_Saisie_Nom(True) Then
            Try
                Me.Base_Sauvegarder_Document()
            Catch ex As Exception
                MsgBox(Me._oLocal.GetText(Asy.IdRes, "_#0758", "Erreur système (%1) : %2", {"Fichier_Ecrire", ex.Message}), MsgBoxStyle.Critical, Caption)
                Return
            End Try

            Me._frmCube.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Shows the name dialog in save or rename wording and returns True only on OK with a name not
    ''' already in the list. _oDoc.Nom_Doc changes only in that case, and the dialog is disposed on
    ''' both paths.
    ''' </summary>
    Private Function Document_Saisie_Nom(ByVal p_Renommer As Boolean) As Boolean
        Dim oFrm As New frmDialogNomCubeListe
        Dim ret As DialogResult

        With oFrm
            If p_Renommer Then
                .Titre = Me._oLocal.GetText(Asy.IdRes, "_#0790", "Renommer le modèle")
                .LabelText = Me._oLocal.GetText(Asy.IdRes, "_#0791", "Renommer le modèle sous le nom :")
            Else
                .Titre = Me._oLocal.GetText(Asy.IdRes, "_#0529", "Enregistrer le modèle")
                .LabelText = Me._oLocal.GetText(Asy.IdRes, "_#0626", "Enregistrer le modèle sous le nom :")
            End If

            ' The dialog receives the current name as its default and the document layer, against
            ' which Liste_Contient_Nom checks existing names.
            .Formulaire_Configurer(True, p_Renommer, Me._oDoc.Nom_Doc, Me._oAppXmldoc)

            ' A name already in the list turns the result into Retry, so the dialog is shown
            ' again with the duplicate-name warning.
            Do
                .ShowDialog()
                ret = .DialogResult
                If ret = DialogResult.OK Then
                    If .Liste_Contient_Nom() Then
                        MsgBox(Me._oLocal.GetText(Asy.IdRes, "_#0627", "Le modèle '%1' existe déjà.", {.Nom}), MsgBoxStyle.Exclamation, oFrm.Titre)
                        ret = DialogResult.Retry
                    End If
                End If
            Loop While ret = DialogResult.Retry
        End With

        If ret = DialogResult.OK Then
            Me._oDoc.Nom_Doc = oFrm.Nom
            oFrm.Dispose()
            Return True
        Else
            oFrm.Dispose()
            Return False
        End If
    End Function

#End Region
#Region "Basculer Documents"

    ''' <summary>
    ''' Stores the consultation date for the current row in the base, then publishes its id as a
    ''' checked selection on the document messenger context.
    ''' </summary>
    Private Sub Document_Recents_Basculer()
        Dim oMessenger As claMessengerSelection

        Me._oAppXmldoc.Update_Date_consultation(Me.row_DetailDoc.id_xmldoc)

        oMessenger = New claMessengerSelection
        oMessenger.Id_Table = eSchemaTable.crmd_xmldoc
        oMessenger.Checked = True
        oMessenger.ItemList.Add(Me.row_DetailDoc.id_xmldoc)
        CalreVo.Wpf.Messenger.Default.Send(Of claMessengerSelection)(oMessenger, eMessengerContext.document)

    End Sub

#End Region


    ''' <summary>
    ''' Delegates to the document layer using the current row's owner id and sharing level, so
    ''' row_DetailDoc must be set before this is called.
    ''' </summary>
    Public Function Peut_sauvegarder_modele_cube() As Boolean

        Return Me._oAppXmldoc.Peut_modifier_document(Me.row_DetailDoc.id_user_prop, Me.row_DetailDoc.niveau_part_enum)

    End Function

#Region "Sérialisation"


    ''' <summary>
    ''' Copies every part of the form state into _oDoc in a fixed order, from settings to chart;
    ''' Base_Sauvegarder_Document relies on this running before the XML is built.
    ''' </summary>
    Public Sub Document_Sauver()
        Me.Document_Sauver_Reglages()
        Me.Document_Sauver_Tableau()
        Me.Document_Sauver_Categories()
        Me.Document_Sauver_Mesure_Selectionnees()
        Me.Document_Sauver_Selection()
        Me.Document_Sauver_Filtres()
        Me.Document_Sauver_Graphique()
    End Sub

    ''' <summary>
    ''' Migrer la version du fichier XML de la version 3 à la version 4.
    ''' </summary>
    ''' <remarks>Dans cette version de Reflex, la dessérialisation du fichier XML pour le cube ne pourra se faire qu'à partir de la version 4.</remarks>
    Private Sub Document_Migrer_Fichier_v3()

        ' The converter reads v3 measures and comparison data first. The shared v4 readers then
        ' fill the table, categories and selection, the converter migrates filters and chart, the
        ' layout is restored, and Fichier_XML_Migrer_v3 runs last.
        Dim oMigrationCube As New claWinCubeConvert_v3_v4(Me._frmCube, Me._oBag, Me._App_Cube, Me._oDoc)

        oMigrationCube.Mesure_Selectionnees_DeSerialiser_v3()
        oMigrationCube.Mesure_Comparatif_DeSerialiser_v3()
        Me.Document_Lire_Tableau()
        Me.Document_Lire_Categories()
        Me.Document_Lire_Selection()

        oMigrationCube.Filtres_DeSerialiser_v3()

        Me.Document_Lire_Config_Tableau()

        oMigrationCube.Fichier_XML_Migrer_Graphique_v3()

        Me.Controles_Restaurer_Agencement()

        oMigrationCube.Fichier_XML_Migrer_v3()
    End Sub

    ''' <summary>
    ''' Runs the per-part readers from settings to chart, with the saved control layout restored
    ''' only after all of them have filled the form.
    ''' </summary>
    Private Sub Document_Lire()

        Me.Document_Lire_Reglages()

        Me.Document_Lire_Tableau()
        Me.Document_Lire_Categories()
        Me.Document_Lire_Mesure_Selectionnees()
        Me.Document_Lire_Selection()
        Me.Document_Lire_Filtres()
        Me.Document_Lire_Config_Tableau()
        Me.Document_Lire_Sources()
        Me.Document_Lire_Graphique()

        Me.Controles_Restaurer_Agencement()
    End Sub

    ''' <summary>
    ''' Stores 2 when the chart tab is selected and 1 for any other tab.
    ''' </summary>
    Private Sub Document_Sauver_Reglages()
        If Me._frmCube.ongr_Principal.SelectedTab Is Me._frmCube.ong_Graphique Then
            Me._oDoc.Onglet_Ouvert = 2
        Else
            Me._oDoc.Onglet_Ouvert = 1
        End If
    End Sub

    Private Sub Document_Lire_Reglages()
    End Sub

    ''' <summary>
    ''' Copies the three category slots (0 to 2) of each axis and the time filters from the controls
    ''' into _oDoc.Tableau. A column slot that is not a gap field gets Gap -1S; otherwise Gap comes
    ''' from the sort-name combo's selected value, which must convert to Short. Sort orders are
    ''' stored as raw SelectedIndex, so -1 is kept when nothing is selected, and the filter texts
    ''' and dates are copied unchanged.
    ''' </summary>
    Private Sub Document_Sauver_Tableau()
        With Me._frmCube

            For i As Integer = 0 To 2
                Me._oDoc.AxeCol(i).FieldName = .AxeCol.Cat(i).FieldName
                Me._oDoc.AxeCol(i).chk_Sum = .AxeCol.Cat(i).chk_Sum.Checked
                Me._oDoc.AxeCol(i).cbo_SortOrder = .AxeCol.Cat(i).cbo_SortOrder.SelectedIndex

                If .AxeCol.Cat(i).IsGapField Then
                    Me._oDoc.AxeCol(i).Gap = CType(.AxeCol.Cat(i).cbo_SortName.SelectedValue, Short)
                Else
                    Me._oDoc.AxeCol(i).Gap = -1S
                End If

                Me._oDoc.AxeRow(i).FieldName = .AxeRow.Cat(i).FieldName
                Me._oDoc.AxeRow(i).chk_Sum = .AxeRow.Cat(i).chk_Sum.Checked
                Me._oDoc.AxeRow(i).chk_Score = .AxeRow.Cat(i).chk_Score.Checked
                Me._oDoc.AxeRow(i).chk_Highlight = .AxeRow.Cat(i).chk_Highlight.Checked

                Me._oDoc.AxeRow(i).cbo_SortName = Me.Controles_Serialiser_Combo_Sort(.AxeRow.Cat(i).cbo_SortName)

                Me._oDoc.AxeRow(i).cbo_SortOrder = .AxeRow.Cat(i).cbo_SortOrder.SelectedIndex
            Next

            Me._oDoc.Tableau.chk_Sum_C_Report = .AxeCol.Chk_Sum_Report.Checked
            Me._oDoc.Tableau.chk_Repartition_C_Report = .AxeCol.chk_Repartition_Report.Checked
            Me._oDoc.Tableau.chk_Cum_C_Report = .AxeCol.Chk_Cum_Report.Checked
            Me._oDoc.Tableau.chk_RepartitionCum_C_Report = .AxeCol.chk_RepartitionCum_Report.Checked

            Me._oDoc.Tableau.chk_Sum_R_Report = .AxeRow.Chk_Sum_Report.Checked
            Me._oDoc.Tableau.chk_Score_R_Report = .AxeRow.chk_Score_Report.Checked

            Me._oDoc.Tableau.txt_FiltreAnneeDeb = .txt_FiltreAnneeDeb.BoxText
            Me._oDoc.Tableau.txt_FiltreAnneeFin = .txt_FiltreAnneeFin.BoxText
            Me._oDoc.Tableau.txt_FiltreTrimestreDeb = .txt_FiltreTrimestreDeb.BoxText
            Me._oDoc.Tableau.txt_FiltreTrimestreFin = .txt_FiltreTrimestreFin.BoxText
            Me._oDoc.Tableau.txt_FiltreMoisDeb = .txt_FiltreMoisDeb.BoxText
            Me._oDoc.Tableau.txt_FiltreMoisFin = .txt_FiltreMoisFin.BoxText
            Me._oDoc.Tableau.txt_FiltreSemDeb = .txt_FiltreSemDeb.BoxText
            Me._oDoc.Tableau.txt_FiltreSemFin = .txt_FiltreSemFin.BoxText
            Me._oDoc.Tableau.txt_FiltreJourDeb = .txt_FiltreJourDeb.BoxText
            Me._oDoc.Tableau.txt_FiltreJourFin = .txt_FiltreJourFin.BoxText
            Me._oDoc.Tableau.dat_FiltreDateDu = .dat_FiltreDateDu.BoxDate
            Me._oDoc.Tableau.dat_FiltreDateAu = .dat_FiltreDateAu.BoxDate
            Me._oDoc.Tableau.chk_FiltreNbPeriodes = .chk_FiltreNbPeriodes.Checked
            Me._oDoc.Tableau.upd_FiltreNbPeriodes = .upd_FiltreNbPeriodes.Value
            Me._oDoc.Tableau.cbo_FiltreNbPeriodes = .cbo_FiltreNbPeriodes.SelectedIndex
            Me._oDoc.Tableau.chk_FiltrePeriodeEnCours = .chk_FiltrePeriodeEnCours.Checked
            Me._oDoc.Tableau.chk_AnneeACeJour = .chk_AnneeACeJour.Checked
            Me._oDoc.Tableau.chk_AnneeACeJourAuto = .chk_AnneeACeJourAuto.Checked
            Me._oDoc.Tableau.dat_AnneeACeJour = .dat_AnneeACeJour.BoxDate

        End With
    End Sub
#End Region

End Class
