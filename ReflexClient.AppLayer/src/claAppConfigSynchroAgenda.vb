Imports ReflexClient.DataLayer
Imports CalreVo.Sync

Public Class claAppConfigSynchroAgenda

#Region "Déclarations des variables privées"

	Private m_oAppLayer As ClaAppLayer

	Private m_iId_User As Short = (-1)
	Private m_eSource As eAgendaSource
	Private m_sId_Mailbox As String = String.Empty
	Private m_sEmail As String = String.Empty
	Private m_sId_Calend As String = String.Empty
	Private m_sNom_Calend As String = String.Empty
	Private m_bEst_Principal As Boolean = False
	Private m_eTypeEvt As eTypeEvt
	Private m_iNb_Jours_Passe As Short = 0
	Private m_iNb_Jours_Futur As Short = 0
	Private m_bEst_Premiere As Boolean = False
	Private m_bSynchroniser_Rdv_Rec As Boolean = False

#End Region

#Region "Constructeurs"

	''' <summary>
       ''' Constructeur forçant le passage des éléments essentiels à l'instanciation de l'objet "claAppConfigSynchroAgenda". 
       ''' </summary>
       ''' <param name="p_oBaseCliente">Variable permettant de référencer la couche applicative (ClaAppLayer) dans son ensemble au sein de la classe "claAppConfigSynchroAgenda"</param>
	Public Sub New(ByVal p_oBaseCliente As ClaAppLayer)

		m_oAppLayer = p_oBaseCliente
	End Sub

#End Region

#Region "Propriétés publiques"

	''' <summary>
	''' Identifiant du compte utilisateur
	''' </summary>
	Public Property Id_User() As Short
		Get
			Return m_iId_User
		End Get
		Set(ByVal value As Short)
			m_iId_User = value
		End Set
	End Property

	''' <summary>
	''' Source de l'agenda.
       ''' <remarks>
       ''' Cette valeur peut être modifiée entrainant un recalcul du libellé pour qu'il corresponde à la valeur courante spécifiée.
       ''' </remarks>
       ''' </summary>        
	Public Property Source() As eAgendaSource
		Get
			Return m_eSource
		End Get
		Set(ByVal value As eAgendaSource)
			m_eSource = value
		End Set
	End Property

	''' <summary>
	''' Libellé de la source de l'agenda
       ''' <remarks>
       ''' La lecture est en "ReadOnly". 
       ''' Pour recalculer le contenu de la "Source" il faut modifier la valeur du "Source"
       ''' </remarks>
	''' </summary>
	''' <value>Libellé de la source</value>
	Public ReadOnly Property Libelle_Source() As String
		Get
			Dim lp_oCache As claAppCache = m_oAppLayer.Cache
			If lp_oCache Is Nothing Then
				Return ""
			Else
				Return m_oAppLayer.Cache.LibFix_AgendaSource(m_eSource)
			End If
		End Get
	End Property

	''' <summary>
       ''' Identifiant de la Mailbox dans laquelle l'agenda est rattaché
	''' </summary>
	Public Property Id_Mailbox() As String
		Get
			Return m_sId_Mailbox
		End Get
		Set(ByVal value As String)
			m_sId_Mailbox = value
		End Set
	End Property

	''' <summary>
       ''' Identifiant de l'adresse mail du compte utilisé pour la synchronisation
	''' </summary>
	Public Property Email() As String
		Get
			Return m_sEmail
		End Get
		Set(ByVal value As String)
			m_sEmail = value
		End Set
	End Property

	''' <summary>
	''' Identifiant de l'agenda synchronisé
	''' </summary>
	Public Property Id_Calend() As String
		Get
			Return m_sId_Calend
		End Get
		Set(ByVal value As String)
			m_sId_Calend = value
		End Set
	End Property

	''' <summary>
	''' Nom de l'agenda
	''' </summary>
	Public Property Nom_Calend() As String
		Get
			Return m_sNom_Calend
		End Get
		Set(ByVal value As String)
			m_sNom_Calend = value
		End Set
	End Property

	''' <summary>
	''' Indicateur précisant si le calendrier concerné est le principal associé au compte
	''' </summary>
	Public Property est_Principal() As Boolean
		Get
			Return m_bEst_Principal
		End Get
		Set(ByVal value As Boolean)
			m_bEst_Principal = value
		End Set
	End Property

	''' <summary>
	''' Type de l'évènement synchronise ('Réunion','RDV' etc...)
	''' </summary>
	Public Property TypeEvt() As eTypeEvt
		Get
			Return m_eTypeEvt
		End Get
		Set(ByVal value As eTypeEvt)
			m_eTypeEvt = value
		End Set
	End Property

	''' <summary>
	''' Indicateur permettant de savoir si on synchronise les rdv de Reflex vers le calendrier collaboratif
	''' </summary>
	Public Property Synchroniser_Rdv_Rec() As Boolean
		Get
			Return m_bSynchroniser_Rdv_Rec
		End Get
		Set(ByVal value As Boolean)
			m_bSynchroniser_Rdv_Rec = value
		End Set
	End Property

	''' <summary>
	''' Nombre de jours synchronisés dans le passé
	''' </summary>
	Public Property Nb_Jours_Passe() As Short
		Get
			Return m_iNb_Jours_Passe
		End Get
		Set(ByVal value As Short)
			m_iNb_Jours_Passe = value
		End Set
	End Property

	''' <summary>
	''' Nombre de jours synchronisés dans le futur
	''' </summary>
	Public Property Nb_Jours_Futur() As Short
		Get
			Return m_iNb_Jours_Futur
		End Get
		Set(ByVal value As Short)
			m_iNb_Jours_Futur = value
		End Set
	End Property

	''' <summary>
	''' Indicateur de première synchro
	''' </summary>
	Public Property Est_Premiere() As Boolean
		Get
			Return m_bEst_Premiere
		End Get
		Set(ByVal value As Boolean)
			m_bEst_Premiere = value
		End Set
	End Property

#End Region

#Region "Méthodes PUBLIC"

	''' <summary>
	''' Chargement des préférences de synchronisation de l'agenda.
	''' </summary>
	Public Sub Charger_Preferences_Base()			

		Id_User = Convert.ToInt16(oDataBase.Registre.ReadKey(t.bdy("", 59204), t.bdy("", 58485)))

           'Chargement de la source de l'agenda
           Dim p_src_codeFix As Byte = 0
           Dim p_retour As Boolean
           p_retour = Byte.TryParse(oDataBase.Registre.ReadKey(t.bdy("", 59607), t.bdy("", 59226)), p_src_codeFix)
           If p_retour = False Then p_src_codeFix = 0
           If System.Enum.IsDefined(GetType(eAgendaSource), p_src_codeFix) = False Then p_src_codeFix = 0
           Source = p_src_codeFix

           m_sId_Mailbox = oDataBase.Registre.ReadKey(t.bdy("", 63718), "")
		Me.Email = oDataBase.Registre.ReadKey(t.bdy("", 62246), "")
		Me.Id_Calend = oDataBase.Registre.ReadKey(t.bdy("", 63255), "")
		Me.Nom_Calend = oDataBase.Registre.ReadKey(t.bdy("", 59038), "")

		If Boolean.TryParse(oDataBase.Registre.ReadKey(t.bdy("", 57510), t.bdy("", 62424)), Me.est_Principal) = False Then Me.est_Principal = False
           'Lecture du type d'évènement, valeur par défaut si la valeur lue n'est pas un eTypeEvt
           If System.Enum.TryParse(Of eTypeEvt)(oDataBase.Registre.ReadKey(t.bdy("", 59314), t.bdy("", 62144)), Me.TypeEvt) = False Then Me.TypeEvt = eTypeEvt.Rdv
           If Boolean.TryParse(oDataBase.Registre.ReadKey(t.bdy("", 58817), t.bdy("", 63462)), Me.Synchroniser_Rdv_Rec) = False Then Me.Synchroniser_Rdv_Rec = False
           If Short.TryParse(oDataBase.Registre.ReadKey(t.bdy("", 59331), t.bdy("", 61062)), Me.Nb_Jours_Passe) = False Then Me.Nb_Jours_Passe = 0
           If Short.TryParse(oDataBase.Registre.ReadKey(t.bdy("", 59115), t.bdy("", 61062)), Me.Nb_Jours_Futur) = False Then Me.Nb_Jours_Futur = 0
           If Boolean.TryParse(oDataBase.Registre.ReadKey(t.bdy("", 59756), t.bdy("", 62424)), Me.Est_Premiere) = False Then Me.Est_Premiere = False
       End Sub

	''' <summary>
	''' Sauvegarde les données du compte utilisateur lié à la synchronisation.
	''' </summary>
	Public Sub Sauvegarder_Preferences_Synchro_Agenda()
           oDataBase.Registre.WriteKey(t.bdy("", 62983), Me.Id_User.ToString)
           oDataBase.Registre.WriteKey(t.bdy("", 63596), CByte(Me.Source).ToString)
           oDataBase.Registre.WriteKey(t.bdy("", 63293), Me.Id_Mailbox)
           oDataBase.Registre.WriteKey(t.bdy("", 58900), Me.Email)
           oDataBase.Registre.WriteKey(t.bdy("", 58356), Me.Id_Calend)
           oDataBase.Registre.WriteKey(t.bdy("", 63333), Me.Nom_Calend)
           oDataBase.Registre.WriteKey(t.bdy("", 61074), Me.est_Principal.ToString)
           oDataBase.Registre.WriteKey(t.bdy("", 63721), CInt(Me.TypeEvt).ToString)
           oDataBase.Registre.WriteKey(t.bdy("", 63731), Me.Synchroniser_Rdv_Rec.ToString)
           oDataBase.Registre.WriteKey(t.bdy("", 57763), Me.Nb_Jours_Passe.ToString)
           oDataBase.Registre.WriteKey(t.bdy("", 62751), Me.Nb_Jours_Futur.ToString)
           oDataBase.Registre.WriteKey(t.bdy("", 59527), Me.Est_Premiere.ToString)
       End Sub

	''' <summary>
	''' Retirer l'indicateur de première synchro de l'agenda.
	''' </summary>
	Public Sub Retirer_Indicateur_Premiere_Synchro_Agenda()
           Me.Est_Premiere = False
           oDataBase.Registre.WriteKey(t.bdy("", 60898), Me.Est_Premiere.ToString)
       End Sub

#End Region

End Class
