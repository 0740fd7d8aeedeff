Public Class dicTypeMetaChamp
	Inherits Dictionary(Of eTypeMetaChamp, dicTypeMetaChamp.claTypeMetaChamp)

	''' <summary>
	''' Propriété permettant de connaître l'élément sélectionné
	''' </summary>
	Public Property SelectedItem As claTypeMetaChamp

    Public Sub New(p_oBag As ReflexClient.Common.claBag)

		Me.init_bag(p_oBag)

		Me.Select(eTypeMetaChamp.Separateur)

	End Sub

	''' <summary>
	''' Procédure permettant à l'extérieur de sélectionner un type de meta champ
	''' </summary>
	Public Sub [Select](p_TypeMetaChamp As eTypeMetaChamp)

		Me.SelectedItem = Me.Item(p_TypeMetaChamp)

	End Sub

	''' <summary>
	''' Procédure permettant de gérer l'id du DICO à partir des infos utilisateurs
	''' qui ne doivent pas se préoccuper de ce champs
	''' </summary>
	Public Overloads Sub Add(key As eTypeMetaChamp, value As claTypeMetaChamp)

		value.Id = key

		MyBase.Add(key, value)

	End Sub

#Region "claTypeMetaChamp interne"

    Public Class claTypeMetaChamp

		''' <summary>
		''' ID Métachamp
		''' </summary>
		Public Property Id As eTypeMetaChamp

		''' <summary>
		''' Libellé qui tient compte d'autre chose (le flag vvf par ex)
		''' </summary>
		Public Property Description As String = ""

		''' <summary>
		''' If true alors il ne s'agit pas d'un controle mais d'un séparateur de groupe 
		''' </summary>
		Public Property EstSeparateur As Boolean = False

        ''' <summary>
        ''' Valeur défaut d'un champ
        ''' </summary>
        Public Property ValeurDefaut As String = Nothing

		''' <summary>
		''' Liste Nb Lignes à afficher pour un métachamp noté
		''' </summary>
		Public Property ListeNbLignes As New Dictionary(Of Byte, String)

		''' <summary>
		''' Retour le label pour afficher dans une enumération bouton radio
		''' </summary>
		Public Function GetName() As String
			Return [Enum].GetName(GetType(eTypeMetaChamp), Me.Id)
		End Function

		Public Overrides Function ToString() As String
			Return Me.Description
		End Function

	End Class

#End Region

#Region "Init Dico"

#Region "Init Via Bag"

	''' <summary>
	''' Initialisation via un bag
	''' </summary>
	Private Sub init_bag(p_oBag As ReflexClient.Common.claBag)

		Me.Add(eTypeMetaChamp.Separateur, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = ""})

		Me.Add(eTypeMetaChamp.Note, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = "",
			.ListeNbLignes = New Dictionary(Of Byte, String) From {
				{2, Loc.GetText(Asy.IdRes, "", "", CStr(2), CStr(3))},
				{3, Loc.GetText(Asy.IdRes, "", "", CStr(3), CStr(5))},
				{4, Loc.GetText(Asy.IdRes, "", "", CStr(4), CStr(6))},
				{5, Loc.GetText(Asy.IdRes, "", "", CStr(5), CStr(8))}}})

		Me.Add(eTypeMetaChamp.Texte, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = ""})

		Me.Add(eTypeMetaChamp.Entier, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = ""})

		Me.Add(eTypeMetaChamp.DateSimple, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", "")})

		Me.Add(eTypeMetaChamp.DateHeure, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", "")})

		Me.Add(eTypeMetaChamp.Reel, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = ""})

		Me.Add(eTypeMetaChamp.Monetaire, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = ""})

		Me.Add(eTypeMetaChamp.Booleen, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = ""})

		Me.Add(eTypeMetaChamp.Liste, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = ""})

		Me.Add(eTypeMetaChamp.ListeMultiple, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = ""})

		Me.Add(eTypeMetaChamp.Telephone, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = ""})

		Me.Add(eTypeMetaChamp.Email, New claTypeMetaChamp With {
			.Description = Loc.GetText(Asy.IdRes, "", ""),
			.ValeurDefaut = ""})

		Me.Add(eTypeMetaChamp.Separateur_Groupe1, New claTypeMetaChamp With {.EstSeparateur = True})

		Me.Add(eTypeMetaChamp.Separateur_Groupe2, New claTypeMetaChamp With {.EstSeparateur = True})

	End Sub

#End Region

#End Region

End Class
