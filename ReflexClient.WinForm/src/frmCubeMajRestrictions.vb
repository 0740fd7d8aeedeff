' A modal dialog that edits a cube's synchronisation restrictions: start year, SQL selection
' complement, external-measure selection, ERP restriction codes and the hide-empty-columns option.
' All of these are stored as environment registry keys through the cube object. The caller creates
' the form with its parent frmCubeMaj, then calls Formulaire_Configurer, which stores the context,
' localises, loads the saved values and lays out the panels, in that order. Only the OK button
' leads frm_FormClosing to write the values back and return OK; every other way of closing returns
' Abort without saving. The syntax-test buttons borrow the parent form's source connection, or the
' cube object, and report through message boxes.
Imports System.Windows.Forms
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

Public Class frmCubeMajRestrictions

#Region " Déclaration des variables "

    ''' <summary>
    ''' Supplies the user licence, which gates the external-measure box, and the environment id used
    ''' for syntax tests.
    ''' </summary>
    Private _oBag As claBag

    ''' <summary>
    ''' Compared with "fichier" and "passerelle_conso"; any other value is handled as an ERP
    ''' database source.
    ''' </summary>
    Private _Source_Donnees As String

    ''' <summary>
    ''' All settings are read and written through this cube; it is Nothing until
    ''' Formulaire_Configurer runs, so no other member may be used before then.
    ''' </summary>
    Private _App_cube As claAppCubeAbstract

    ''' <summary>
    ''' The parent form provides the source connections and the BaseERP object used when testing the
    ''' selection complement.
    ''' </summary>
    Private _frmCubeMaj As frmCubeMaj
    ''' <summary>
    ''' Set only as the last step of Formulaire_Configurer; the restriction picker refuses to open
    ''' while it is False.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Set by Formulaire_Saisie_Enregistrer and used by frm_FormClosing to choose between OK and
    ''' Abort.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False

    ''' <summary>
    ''' Only the OK button sets this; frm_FormClosing saves only when it is True.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

#End Region

#Region " Propriétés & évènements "

    Public ReadOnly Property Formulaire_Charge() As Boolean
        Get
            Return _FormulaireCharge
        End Get
    End Property

    ''' <summary>
    ''' The parent is only stored here; Formulaire_Configurer must be called before the form is
    ''' shown, because the cube fields are still Nothing.
    ''' </summary>
    Public Sub New(ByRef p_frm As frmCubeMaj)

        ' #########################################################################################################################################
        ' Cet appel est requis par le concepteur Windows Form.
        Me.InitializeComponent()

        ' #########################################################################################################################################
        ' Ajoutez le code d'initialisation après l'appel de InitializeComponent().

        Me._frmCubeMaj = p_frm

    End Sub

    ''' <summary>
    ''' Escape closes without setting the OK flag, so frm_FormClosing takes the Abort branch and
    ''' nothing is written.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode

            Case Keys.Escape

                ' sortie sans sauvegarde
                Me._Btn_Escape_clic = True
                Me.Close()

        End Select

    End Sub

    ''' <summary>
    ''' Runs for every close path, including the title-bar close button. Setting DialogResult here
    ''' is what ShowDialog returns to the caller.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Me._Btn_OK_clic Then

            If Me.Formulaire_Saisie_Enregistrer Then
                ' sauvegarde ok

                Me.DialogResult = CType(IIf(Me._SaisieEnregistree, System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Abort), System.Windows.Forms.DialogResult)

            Else
                ' erreur de sauvegarde

                ' annuler sortie du formulaire
                Me._Btn_OK_clic = False
                ' The OK flag is cleared before the close is cancelled, so a later close without
                ' pressing OK again aborts instead of retrying the save.
                e.Cancel = True

            End If
        Else

            ' sauvegarde annulée (clic bouton annuler ou touche Escape)
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort

        End If

    End Sub

#End Region

#Region " Localisation & Initialisation "

    ''' <summary>
    ''' Each text is fetched by resource id, with the French default used as fallback; an extra
    ''' argument replaces %1.
    ''' </summary>
    Private Sub Formulaire_Localiser()

        Me.box_RestrictionConstruction.Text = g_Local.GetText(Asy.IdRes, "_#2014", "Restrictions de construction")

        Me.txt_AnneeMini.LabelText = g_Local.GetText(Asy.IdRes, "_#2015", "Année de début")

        Me.txt_ComplementSelect.LabelText = g_Local.GetText(Asy.IdRes, "_#0864", "Complément de sélection")

        Me.btn_AfficherRequete.Text = g_Local.GetText(Asy.IdRes, "_#0950", "Voir la requête")

        Me.btn_TesterSyntaxe.Text = g_Local.GetText(Asy.IdRes, "_#0865", "Tester la syntaxe")

        ' The group title joins two resources; with the defaults it reads "Restrictions 'mesures
        ' externes' (Sélection des données dans le fichier Excel)".
        Me.box_RestrictionExterne.Text = g_Local.GetText(Asy.IdRes, "_#2025", "Restrictions 'mesures externes'") & " (" & g_Local.GetText(Asy.IdRes, "_#2026", "Sélection des données dans le fichier %1", "Excel") & ")"

        Me.txt_SelectExterne.LabelText = g_Local.GetText(Asy.IdRes, "_#0864", "Complément de sélection")

        Me.btn_TesterSyntaxeExterne.Text = g_Local.GetText(Asy.IdRes, "_#0865", "Tester la syntaxe")

        Me.box_RestrictionVisualisation.Text = g_Local.GetText(Asy.IdRes, "_#2016", "Restrictions de visualisation")

        Me.chk_CacherColonnesNonRenseignees.Text = g_Local.GetText(Asy.IdRes, "_#2017", "Cacher les axes de données non renseignés par l'ERP")

        Me.btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

    End Sub

    ''' <summary>
    ''' Order matters: the fields must be stored before anything reads them, and Formulaire_Agencer
    ''' runs after loading because it blanks some loaded fields. The ByRef parameters are only read.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_oBag As claBag, ByRef p_Source_Donnees As String, ByRef p_AppCube As claAppCubeAbstract)

        Me._oBag = p_oBag
        Me._Source_Donnees = p_Source_Donnees
        Me._App_cube = p_AppCube

        Me.Formulaire_Localiser()

        Me.Text = g_Local.GetText(Asy.IdRes, "_#2018", "Restrictions de synchronisation du cube %1", Me._App_cube.Info.NomCube)

        Me.Formulaire_Saisie_Charger()

        Me.Formulaire_Agencer()

        Me._FormulaireCharge = True

    End Sub

    ''' <summary>
    ''' The panels depend on the cube's configuration. With CRM tables, both restriction panels are
    ''' hidden and a message is shown. A cube with no parent shows both panels. A child cube hides
    ''' the construction panel and names its parent's cube type in the message.
    ''' </summary>
    Private Sub Formulaire_Agencer()

        If Me._App_cube.Config_DepuisTablesCRM Then

            Me.pan_RestrictionConstruction.Visible = False

            Me.lbl_Message_Onglet_Cube.Text = g_Local.GetText(Asy.IdRes, "_#1350", "La synchronisation ne s'applique pas au cube %1.", Me._App_cube.Info.TitreCube)
            Me.lbl_Message_Onglet_Cube.Visible = True
            Me.pan_RestrictionExterne.Visible = False

        Else

            If Me._App_cube.Info.TypeCubeParent = eTypeCube.CUBE_UNDEFINED Then

                Me.pan_RestrictionConstruction.Visible = True
                Me.lbl_Message_Onglet_Cube.Visible = False
                Me.pan_RestrictionExterne.Visible = True

            Else

                Me.pan_RestrictionConstruction.Visible = False
                ' The parent is named by its eTypeCube member name, taken through
                ' System.Enum.GetName.
                Me.lbl_Message_Onglet_Cube.Text = g_Local.GetText(Asy.IdRes, "_#1011", "La synchronisation du cube %1 est réalisée par la synchronisation du cube %2.%/Reportez vous à la configuration de celui-ci.", Me._App_cube.Info.TitreCube, System.Enum.GetName(GetType(eTypeCube), Me._App_cube.Info.TypeCubeParent))
                Me.lbl_Message_Onglet_Cube.Visible = True
                Me.pan_RestrictionExterne.Visible = True

            End If

        End If

        ' For a consolidated gateway the external box is hidden and its text is blanked, so saving
        ' stores an empty SelectExterne key.
        If Me._Source_Donnees = "passerelle_conso" Then

            Me.box_RestrictionExterne.Visible = False
            Me.txt_SelectExterne.BoxText = ""

        Else

            Me.box_RestrictionExterne.Visible = True
            ' Otherwise the box is always visible, but it can only be edited when the licence has
            ' the external-measures option.
            Me.box_RestrictionExterne.Enabled = Me._oBag.UserLicence.Option_Mesures_Externes

        End If

        ' For CRM-table cubes or a gateway source, the codes are emptied and the checkbox is
        ' cleared; saving then writes an empty code list and "False".
        If Me._App_cube.Config_DepuisTablesCRM OrElse Me._Source_Donnees = "passerelle_conso" Then

            Me.box_RestrictionVisualisation.Visible = False

            Me.txt_RestrictionCodes.BoxText = ""
            Me.chk_CacherColonnesNonRenseignees.Checked = False

        Else

            ' pas de table de restriction : la liste des codes est masquée
            If String.IsNullOrEmpty(Me._App_cube.NomTableRestriction) Then

                Me.box_RestrictionVisualisation.Visible = True

                Me.txt_RestrictionCodes.Visible = False
                Me.txt_RestrictionCodes.BoxText = ""

                ' With no restriction table the codes field is hidden, and the checkbox takes its
                ' place to close the gap.
                Me.chk_CacherColonnesNonRenseignees.Location = Me.txt_RestrictionCodes.Location

            Else

                Me.box_RestrictionVisualisation.Visible = True

            End If

        End If

        ' An empty table name falls to Case Else, although the field is then hidden.
        Select Case Me._App_cube.NomTableRestriction

            Case "crmk_commercial"
                Me.txt_RestrictionCodes.LabelText = g_Local.GetText(Asy.IdRes, "_#0873", "Liste codes commerciaux")

            Case "crmk_acheteur"
                Me.txt_RestrictionCodes.LabelText = g_Local.GetText(Asy.IdRes, "_#0874", "Liste codes acheteurs")

            Case Else
                Me.txt_RestrictionCodes.LabelText = g_Local.GetText(Asy.IdRes, "_#0875", "Liste codes autorisés")

        End Select

    End Sub

#End Region

#Region " Gestion des données(chargement,mise à jour,enregistrement) "

    ''' <summary>
    ''' Keys are the cube code plus a suffix; with a code of ABC the start year is read from
    ''' "ABCAnneeMini". The hide-columns key puts the code after its prefix instead and defaults to
    ''' "True".
    ''' </summary>
    Private Sub Formulaire_Saisie_Charger()

        If Me._App_cube.Info.TypeCubeParent = eTypeCube.CUBE_UNDEFINED Then

            Me.txt_AnneeMini.BoxText = Me._App_cube.Registre_ReadKey_Env(Me._App_cube.CodeCube & "AnneeMini", "", False)
            Me.txt_ComplementSelect.BoxText = Me._App_cube.Registre_ReadKey_Env(Me._App_cube.CodeCube & "ComplementSelect", "", False)

        Else

            ' CUBE ENFANT: INTERDICTION DE PARAMÉTRER UNE LIMITE (ou une restriction) DE DÉBUT DE PERIODE

            Me.txt_AnneeMini.BoxText = ""
            ' The blanked values are written back when OK is pressed, so saving a child cube
            ' clears any stored year or complement.
            Me.txt_ComplementSelect.BoxText = ""

        End If

        Me.txt_SelectExterne.BoxText = Me._App_cube.Registre_ReadKey_Env(Me._App_cube.CodeCube & "SelectExterne", "", False)

        Me.txt_RestrictionCodes.BoxText = Me._App_cube.Registre_ReadKey_Env(Me._App_cube.Cle_Registre_RestrictionCodesERP, "", False)

        ' CBool raises an exception if the stored text is not convertible to a Boolean.
        Me.chk_CacherColonnesNonRenseignees.Checked = CBool(Me._App_cube.Registre_ReadKey_Env("CacherCol_NonRenseignees_" & Me._App_cube.CodeCube, "True", False))

    End Sub

    ''' <summary>
    ''' Every key is written, even for hidden or blanked fields, so those fields overwrite the
    ''' stored values with what the form holds. The function returns True after all the writes.
    ''' </summary>
    Private Function Formulaire_Saisie_Enregistrer() As Boolean

        ' When the control's integer value is 0, the key is emptied instead of storing the text.
        If Me.txt_AnneeMini.GetIntegerValue = 0 Then
            Me._App_cube.Registre_WriteKey_Env(Me._App_cube.CodeCube & "AnneeMini", "", False)
        Else
            Me._App_cube.Registre_WriteKey_Env(Me._App_cube.CodeCube & "AnneeMini", Me.txt_AnneeMini.BoxText, False)
        End If

        ' le complément de sélection est sauvegardé quoiqu'il arrive

        Me._App_cube.Registre_WriteKey_Env(Me._App_cube.CodeCube & "ComplementSelect", Me.txt_ComplementSelect.BoxText, False)

        Me._App_cube.Registre_WriteKey_Env(Me._App_cube.CodeCube & "SelectExterne", Me.txt_SelectExterne.BoxText, False)

        Me._App_cube.Registre_WriteKey_Env(Me._App_cube.Cle_Registre_RestrictionCodesERP, Me.txt_RestrictionCodes.BoxText, False)

        Me._App_cube.Registre_WriteKey_Env("CacherCol_NonRenseignees_" & Me._App_cube.CodeCube, Me.chk_CacherColonnesNonRenseignees.Checked.ToString, False)

        ' DateConfigCube is one shared key, not prefixed by the cube code; it holds the current
        ' time in ISO form.
        Me._App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeTools.DateTimeToISO(Now), False)

        Me._SaisieEnregistree = True

        Return True

    End Function

#Region " Autres opérations "

    ''' <summary>
    ''' Disables the three syntax-test buttons; it is public, so the caller decides when.
    ''' </summary>
    Public Sub Formulaire_Desactiver_Test_Syntaxe()

        Me.btn_AfficherRequete.Enabled = False
        Me.btn_TesterSyntaxe.Enabled = False

        Me.btn_TesterSyntaxeExterne.Enabled = False

    End Sub

    ''' <summary>
    ''' First opens the source that matches the data source type through the parent form. If that
    ''' fails, the cursor is restored and the method returns without a message. On success, it tests
    ''' the selection complement against the cube type and disconnects.
    ''' </summary>
    Private Sub Action_Tester_Syntaxe(ByVal p_Demande_Requete As eDemandeRequeteSQL)

        Dim blnSyntaxeOK As Boolean

        Dim strMessage As String = ""
        Dim strMessage_Select As String = ""

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The file connection is always requested with REQUETE_SQL, whatever p_Demande_Requete is.
        If Me._Source_Donnees = "fichier" Then

            ' connexion driver 'excel ADODB' (fichier) pour tester les requêtes

            blnSyntaxeOK = Me._frmCubeMaj.Connexion_Source_Fichiers_Interactif(eDemandeRequeteSQL.REQUETE_SQL)

        ElseIf Me._Source_Donnees = "passerelle_conso" Then

            ' connexion passerelle consolidée pour tester les requêtes

            blnSyntaxeOK = Me._frmCubeMaj.Connexion_Source_Base_Consolidee_Interactif()

        Else

            ' connexion base ERP

            blnSyntaxeOK = Me._frmCubeMaj.Connexion_Source_Base_Interactif(False)

        End If

        If Not blnSyntaxeOK Then

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            Exit Sub

        End If

        Dim oSynchro As claWinCubeSynchro = New claWinCubeSynchro(_oBag, Me._frmCubeMaj.BaseERP, Me._oBag.UserInfo.Id_Env, "")

        blnSyntaxeOK = oSynchro.Tester_Syntaxe_Synchronisation(Me.txt_ComplementSelect.BoxText, Me._App_cube.Info.TypeCube, p_Demande_Requete)

        ' The generated request and the error text are taken from BaseERP before the source is
        ' disconnected.
        strMessage_Select = Me._frmCubeMaj.BaseERP.LastRequest

        strMessage = Me._frmCubeMaj.BaseERP.ErrorMsg

        Me._frmCubeMaj.Deconnexion_Base_Source()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' afficher la sélection en cas d'affichage de la requêtes SQL

        If p_Demande_Requete = eDemandeRequeteSQL.AFFICHER_REQUETE_SQL Then

            ' In display mode the SQL is shown whether the test succeeded or not.
            MsgBox(strMessage_Select, MsgBoxStyle.Information, "")

        Else

            If blnSyntaxeOK Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0767", "Syntaxe correcte."), MsgBoxStyle.Information, "")
            Else
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0768", "Syntaxe incorrecte.") & vbCrLf & vbCrLf & strMessage, MsgBoxStyle.Critical, "")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Needs no source connection: the cube object checks the external selection itself and exposes
    ''' the request it built and the error text. Its only caller here passes REQUETE_SQL.
    ''' </summary>
    Private Sub Action_Tester_Syntaxe_Externe(ByVal p_Demande_Requete As eDemandeRequeteSQL)

        Dim blnSyntaxeOK As Boolean

        Dim strMessage As String = ""
        Dim strMessage_Select As String = ""

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        blnSyntaxeOK = Me._App_cube.Tester_Syntaxe_SQL_Restriction(Me.txt_SelectExterne.BoxText)

        strMessage_Select = Me._App_cube.LastExtractorRequest

        strMessage = Me._App_cube.ErrorMsg

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' afficher la sélection en cas d'affichage de la requêtes SQL

        If p_Demande_Requete = eDemandeRequeteSQL.AFFICHER_REQUETE_SQL Then

            MsgBox(strMessage_Select, MsgBoxStyle.Information, "")

        Else

            If blnSyntaxeOK Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0767", "Syntaxe correcte."), MsgBoxStyle.Information, "")
            Else
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0768", "Syntaxe incorrecte.") & vbCrLf & vbCrLf & strMessage, MsgBoxStyle.Critical, "")
            End If

        End If

    End Sub

#End Region

#End Region

#Region " Restriction "

    ''' <summary>
    ''' Opens the code picker under the codes field, preloaded with the table's codes and the
    ''' current list as its filter expression, with multiple selection of codes rather than labels.
    ''' It does nothing before configuration or when the cube has no restriction table.
    ''' </summary>
    Private Sub Action_Ouvrir_Picker_Restriction()

        Dim rectFenetreParent As Rectangle
        Dim rectEcran As Rectangle

        Dim frmCodeLib As New frmPickerCodeLib

        If Not Me._FormulaireCharge OrElse _
           String.IsNullOrEmpty(Me._App_cube.NomTableRestriction) _
           Then
            Exit Sub
        End If

        With frmCodeLib
            Me._App_cube.Fill_Liste_CodeLibelle_Restriction(.ds_ListeCodes)

            ._DataTableName = Me._App_cube.NomTableRestriction
            ._FiltreGrille = ""
            ._SelectionMultiplePermise = True
            ._SelectionLibelle = False

            ._FilterExpression = Me.txt_RestrictionCodes.BoxText
            ._Libelle_Liste = Me.txt_RestrictionCodes.LabelText

            rectFenetreParent = Me.txt_RestrictionCodes.RectangleToScreen(Me.txt_RestrictionCodes.ClientRectangle)
            ' The picker starts near the field's right button: for a field at screen X 500 and
            ' width 300, X becomes 784. With a picker width of 400 and a working area ending at
            ' 1080, 1184 exceeds that edge, so X is moved to 680.
            rectFenetreParent.X = rectFenetreParent.X + (Me.txt_RestrictionCodes.Width - 16)

            ' position du lookup en fonction du bord droit de l'écran de l'utilisateur

            rectEcran = Screen.GetWorkingArea(rectFenetreParent)

            ' Shifted so the lookup's right and bottom edges stay within the working area's right
            ' and bottom edges.
            If (rectFenetreParent.X + .Width) > rectEcran.Right Then rectFenetreParent.X = (rectEcran.Right - .Width)
            If (rectFenetreParent.Y + .Height) > rectEcran.Bottom Then rectFenetreParent.Y = (rectEcran.Bottom - .Height)

            .Location = rectFenetreParent.Location

            .Formulaire_Configurer()

            ' On OK, focus moves to the next control in the tab order.
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.Select(True, True)
            End If

            ' The codes are taken back from the picker whatever button closed it, then the picker
            ' is disposed, because ShowDialog does not dispose the form itself.
            Me.txt_RestrictionCodes.BoxText = ._FilterExpression

            .Dispose()

        End With

    End Sub

#End Region

#Region "Gestion des boutons"

    ''' <summary>
    ''' Ctrl+A selects the whole text, and marking the key handled stops the control's default
    ''' handling; the handler below does the same for the external selection.
    ''' </summary>
    Private Sub txt_ComplementSelect_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_ComplementSelect.KeyDown

        Select Case e.KeyValue

            Case Keys.A

                If (e.Control = True) Then

                    Me.txt_ComplementSelect.SelectAll()

                    e.Handled = True

                End If

        End Select

    End Sub

    Private Sub txt_ComplementSelectExterne_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SelectExterne.KeyDown

        Select Case e.KeyValue

            Case Keys.A

                If (e.Control = True) Then

                    Me.txt_SelectExterne.SelectAll()

                    e.Handled = True

                End If

        End Select

    End Sub

    ''' <summary>
    ''' The field's right-hand button is the only entry to the restriction picker.
    ''' </summary>
    Private Sub txt_RestrictionCodes_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_RestrictionCodes.RightButtonClick

        Me.Action_Ouvrir_Picker_Restriction()

    End Sub

    ''' <summary>
    ''' The flag must be set before Close, because frm_FormClosing reads it to decide whether to
    ''' save.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        Me._Btn_OK_clic = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without the OK flag, so the result is Abort and nothing is saved.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click

        Me._Btn_Escape_clic = True

        Me.Close()

    End Sub


    ''' <summary>
    ''' Shows the generated request instead of a success or failure message.
    ''' </summary>
    Private Sub btn_AfficherRequete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AfficherRequete.Click

        Me.Action_Tester_Syntaxe(eDemandeRequeteSQL.AFFICHER_REQUETE_SQL)

    End Sub

    Private Sub btn_TesterSyntaxe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_TesterSyntaxe.Click

        Me.Action_Tester_Syntaxe(eDemandeRequeteSQL.REQUETE_SQL)

    End Sub

    ''' <summary>
    ''' Tests the external selection only; its result never depends on the ERP connection.
    ''' </summary>
    Private Sub btn_TesterSyntaxeExterne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_TesterSyntaxeExterne.Click

        Me.Action_Tester_Syntaxe_Externe(eDemandeRequeteSQL.REQUETE_SQL)

    End Sub

#End Region

End Class
