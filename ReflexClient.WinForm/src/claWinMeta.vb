' Builds Windows Forms tab pages of metadata-driven field slots for one schema table, then moves
' values between those slots and the rows of ds_MetaData. The constructor computes scaled layout
' sizes from the parent form. Initialiser loads the tab and field definitions and the user's
' profile, and Generer_Onglets turns them into tabs holding CtlSlotMetaChamp controls.
' Charger_Donnees fills the slots from data rows found by block number, and Enregistrer_Donnees
' writes changed values back, but only after a load that finished. The remaining methods walk
' every slot of every generated tab to report or accept changes, set the phone country, disable
' tabs or apply profile restrictions.
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Public Class claWinMeta
    Private _oBag As claBag
    Private _Id_Table As eSchemaTable
    Private _oLocal As ClaLocalisation
    Private _oBaseCliente As ClaAppLayer
    Public _oUser As claWinUser

    Private _Win_Profil As claWinProfilChampMeta
    Private _App_MetaConfig As claAppMetaConfig
    Private _ds_MetaOnglet As dsMetaOnglet0
    Private _ds_MetaChamp As dsMetaChamp0
    Private _ds_MetaData As dsMetaData0
    Private _ParentForm As Form
    Private _Onglets As List(Of VSCustomTabPage)
    Private _dicTypeMetaChamp As dicTypeMetaChamp

    ''' <summary>
    ''' Set True only when Charger_Donnees reaches the end without a missing block, so a partial
    ''' load is never saved back by Enregistrer_Donnees.
    ''' </summary>
    Private _Flag_Chargement_OK As Boolean = False

    Private _Hauteur_Slot As Integer
    Private _Largeur_Slot As Integer
    ''' <summary>
    ''' Indexed by screen column number; only entries 1 and 2 are assigned, in
    ''' f_Initialiser_Dimensions.
    ''' </summary>
    Private _X_Onglet(3) As Integer
    Private _Y_Onglet As Integer
    Private _XScaleFactor As Single = 1
    Private _YScaleFactor As Single = 1
    ''' <summary>
    ''' Highest zero-based line a slot may reach in a column; a slot that would end below it is not
    ''' created.
    ''' </summary>
    Private Const _ct_Max_ligne_slot As Integer = 20
    Private Const _ct_Largeur_Onglet As Integer = 642
    Private Const _ct_Marge As Integer = 8

    Public Sub New(ByVal p_Bag As claBag, ByRef p_oBaseCliente As ClaAppLayer, ByRef p_Form As Form, ByVal p_Id_Table As eSchemaTable)
        _oBag = p_Bag
        _oLocal = p_Bag.Local
        _oBaseCliente = p_oBaseCliente
        _ParentForm = p_Form
        _Id_Table = p_Id_Table
        _dicTypeMetaChamp = New dicTypeMetaChamp(_oBag)
        _ds_MetaOnglet = New dsMetaOnglet0
        _ds_MetaChamp = New dsMetaChamp0
        _ds_MetaData = New dsMetaData0
        Me.ds_MetaData.crmd_meta_data.IdentifyColumns()
        ' The dimensions depend on the parent form's scale factors, so this runs after _ParentForm
        ' is assigned.
        Me.f_Initialiser_Dimensions()
    End Sub

    ''' <summary>
    ''' Must run before Generer_Onglets, which reads the tab and field datasets filled here.
    ''' </summary>
    Public Sub Initialiser()
        Dim Id_env As Integer = _oBag.UserInfo.Id_Env
        _App_MetaConfig = New claAppMetaConfig(_oBag, Id_env, _Id_Table)
        _App_MetaConfig.Fill_Liste_Onglets_ByTable(_ds_MetaOnglet, _Id_Table, False)
        _App_MetaConfig.Fill_Liste_Champs(_ds_MetaChamp)
        _Win_Profil = New claWinProfilChampMeta(_oBag, _Id_Table, _oBag.UserInfo.Id_Profil)
    End Sub

    ''' <summary>
    ''' Requires Generer_Onglets to have built _Onglets, and relies on every control of each tab
    ''' being a slot, as Generer_Onglets makes them.
    ''' </summary>
    Public Sub Deconnecter_Evenements()
        Dim oSlot As CtlSlotMetaChamp
        For Each ocmp As VSCustomTabPage In Me._Onglets
            For Each oSlot In ocmp.Controls
                oSlot.Deconnecter_Evenements()
            Next
        Next
    End Sub
    Public Property Onglets() As List(Of VSCustomTabPage)
        Get
            Return Me._Onglets
        End Get
        Set(value As List(Of VSCustomTabPage))
            Me._Onglets = value
        End Set
    End Property
    Public Property App_MetaConfig() As claAppMetaConfig
        Get
            Return Me._App_MetaConfig
        End Get
        Set(value As claAppMetaConfig)
            Me._App_MetaConfig = value
        End Set
    End Property


    Public Property ds_MetaData() As dsMetaData0
        Get
            Return Me._ds_MetaData
        End Get
        Set(value As dsMetaData0)
            Me._ds_MetaData = value
        End Set
    End Property

    Public ReadOnly Property Hauteur_Slot() As Integer
        Get
            Return Me._Hauteur_Slot
        End Get
    End Property

    ''' <summary>
    ''' Base sizes are set at design scale and then multiplied. For example, with an X factor of
    ''' 1.25 the width 305 becomes 381.25, stored as 381, and column 2's left edge 305+24=329
    ''' becomes 411.
    ''' </summary>
    Private Sub f_Initialiser_Dimensions()
        SystemTools.SetScaleFactor(Me._ParentForm, Me._XScaleFactor, Me._YScaleFactor)
        Me._Largeur_Slot = 305
        Me._Hauteur_Slot = 24
        Me._X_Onglet(1) = 8
        Me._X_Onglet(2) = Me._Largeur_Slot + 24
        Me._Y_Onglet = 8

        Me._Largeur_Slot *= Me._XScaleFactor
        Me._Hauteur_Slot *= Me._YScaleFactor
        Me._X_Onglet(1) *= Me._XScaleFactor
        Me._X_Onglet(2) *= Me._XScaleFactor
        Me._Y_Onglet *= Me._YScaleFactor
    End Sub

    ''' <summary>
    ''' ti_Ligne_Ecran_Colonne holds the next free line for each column. Rows are sorted by column,
    ''' then line, so ecran_num_ligne only orders them, and the actual position is the running total
    ''' of the lines before.
    ''' </summary>
    Private Sub f_Generer_Slots(ByVal p_onglet As VSCustomTabPage,
                                ByVal p_id_meta_onglet As Integer)
        Dim oslot As CtlSlotMetaChamp
        Dim ti_Ligne_Ecran_Colonne(2) As Integer
        Dim rows As DataRow() = Me._ds_MetaChamp.crmp_meta_champ.Select("actif=true AND id_meta_onglet=" + p_id_meta_onglet.ToString,
                                                                        "ecran_num_colonne,ecran_num_ligne")

        For Each odr As dsMetaChamp0.crmp_meta_champRow In rows
            ' Separators create no control, but they still advance the column counter below, which
            ' leaves a blank gap.
            If odr.type_champ <> eTypeMetaChamp.Separateur Then
                ' Example: the counter is at 18 and a field spans 3 lines, so 18+3-1=20 is allowed
                ' and the field sits at y = 8+24*18. The counter becomes 21, so a following 1-line
                ' field gives 21 and is skipped.
                If ti_Ligne_Ecran_Colonne(odr.ecran_num_colonne) + odr.ecran_nb_lignes - 1 <= _ct_Max_ligne_slot Then
                    oslot = New CtlSlotMetaChamp(Me)
                    oslot.Location = New Point(_X_Onglet(odr.ecran_num_colonne), _Y_Onglet + _Hauteur_Slot * ti_Ligne_Ecran_Colonne(odr.ecran_num_colonne))
                    oslot.Size = New Size(Me._Largeur_Slot, _Hauteur_Slot * odr.ecran_nb_lignes)
                    oslot.XScaleFactor = Me._XScaleFactor
                    oslot.YScaleFactor = Me._YScaleFactor
                    oslot.Construire_Controle(odr)
                    p_onglet.Controls.Add(oslot)
                End If

            End If
            ' This advances even for skipped slots, so every later field in that column is skipped
            ' too.
            ti_Ligne_Ecran_Colonne(odr.ecran_num_colonne) += odr.ecran_nb_lignes
        Next
    End Sub

    ''' <summary>
    ''' Tabs copy their colours from the model page, and their Tag holds the tab id. On an exception
    ''' a message is shown and _Onglets keeps the tabs built so far.
    ''' </summary>
    Public Sub Generer_Onglets(ByVal p_onglet_modele As TabPage)
        Me._Onglets = New List(Of VSCustomTabPage)
        Try
            Dim oonglet As VSCustomTabPage

            For Each odr As dsMetaOnglet0.crmp_meta_ongletRow In Me._ds_MetaOnglet.crmp_meta_onglet.Rows
                oonglet = New VSCustomTabPage()
                oonglet.Tag = odr.id_meta_onglet
                oonglet.Text = odr.lib_meta_onglet
                oonglet.BackColor = p_onglet_modele.BackColor
                oonglet.UseVisualStyleBackColor = p_onglet_modele.UseVisualStyleBackColor

                f_Generer_Slots(oonglet, odr.id_meta_onglet)
                ' A tab whose fields were all separators or overflowed would be empty, so it is
                ' dropped.
                If oonglet.Controls.Count > 0 Then
                    Me._Onglets.Add(oonglet)
                End If
            Next
        Catch ex As Exception
            MsgBox("Internal Error : claWinMeta.Generer_onglets : " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' The current data row is cached and looked up again only when the slot's block number
    ''' differs, so consecutive slots of one block share one lookup. Only slots where
    ''' Saisie_Possible is set are filled.
    ''' </summary>
    Public Sub Charger_Donnees()
        Dim odr As dsMetaData0.crmd_meta_dataRow = Nothing
        _Flag_Chargement_OK = False
        Dim [of] As Object

        For Each ocmp As VSCustomTabPage In Me._Onglets
            For Each oslot As CtlSlotMetaChamp In ocmp.Controls
                If oslot.Saisie_Possible Then
                    If odr Is Nothing OrElse odr.num_bloc_centaine <> oslot.Num_Bloc Then
                        odr = Me.ds_MetaData.crmd_meta_data.FindByNumBloc(oslot.Num_Bloc)
                        ' A missing block stops the load with the flag still False, which blocks
                        ' any later save.
                        If odr Is Nothing Then
                            MsgBox(String.Format("Internal error : Meta Data Slot {0} : Bloc Number {1} not found", oslot.Num_Champ, oslot.Num_Bloc))
                            Exit Sub
                        End If
                    End If
                    [of] = odr.Get_Valeur_Champ(oslot.Num_Champ)
                    oslot.Set_Valeur_Champ([of])
                End If
            Next
        Next
        _Flag_Chargement_OK = True
    End Sub
    ''' <summary>
    ''' Only slots reporting changes are written, as strings, into their block's row. The slots'
    ''' change state is not reset here; Accepter_Changements does that.
    ''' </summary>
    Public Sub Enregistrer_Donnees()
        Dim odr As dsMetaData0.crmd_meta_dataRow = Nothing
        Dim valeur As String

        If _Flag_Chargement_OK Then
            For Each ocmp As VSCustomTabPage In Me._Onglets
                For Each oslot As CtlSlotMetaChamp In ocmp.Controls
                    If oslot.HasChanges() Then
                        If odr Is Nothing OrElse odr.num_bloc_centaine <> oslot.Num_Bloc Then
                            odr = Me.ds_MetaData.crmd_meta_data.FindByNumBloc(oslot.Num_Bloc)
                            If odr Is Nothing Then
                                MsgBox(String.Format("Internal error : Meta Data Slot {0} : Bloc Number {1} not found", oslot.Num_Champ, oslot.Num_Bloc))
                                Exit Sub
                            End If
                        End If
                        valeur = oslot.Get_Valeur_Champ()

                        odr.Set_Valeur_Champ(oslot.Num_Champ, valeur)
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns on the first changed slot found, scanning tabs and slots in order.
    ''' </summary>
    Public Function HasChanges() As Boolean
        For Each ocmp As VSCustomTabPage In Me._Onglets
            For Each oslot As CtlSlotMetaChamp In ocmp.Controls
                If oslot.HasChanges() Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
    Public Sub Accepter_Changements()
        For Each ocmp As VSCustomTabPage In Me._Onglets
            For Each oslot As CtlSlotMetaChamp In ocmp.Controls
                oslot.AcceptChanges()
            Next
        Next
    End Sub
    ''' <summary>
    ''' Passes the country to every slot, whatever its field type.
    ''' </summary>
    Public Sub Parametrer_Pays_Telephone(ByVal p_pays As String)
        For Each ocmp As VSCustomTabPage In Me._Onglets
            For Each oslot As CtlSlotMetaChamp In ocmp.Controls
                oslot.Parametrer_Pays_Telephone(p_pays)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Every tab is processed even after a True result, and the function returns True if the
    ''' profile reported True for any tab.
    ''' </summary>
    Public Function Appliquer_Restrictions_Onglets(ByVal p_Id_Type_Relation As Integer) As Boolean
        Dim oFlag As Boolean = False

        For Each oonglet As VSCustomTabPage In Me._Onglets
            If Me._Win_Profil.Appliquer_Restrictions_Onglet(oonglet, p_Id_Type_Relation) Then
                oFlag = True
            End If
        Next
        Appliquer_Restrictions_Onglets = oFlag
    End Function
    ''' <summary>
    ''' Enables or disables whole tabs rather than single slots.
    ''' </summary>
    Public Sub Enable_Controls(p_Enable As Boolean)
        For Each oonglet As VSCustomTabPage In Me._Onglets
            oonglet.Enabled = p_Enable
        Next
    End Sub

End Class
