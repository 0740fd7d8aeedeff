' Builds the list of permission entries for the société record form in two steps. First come 23
' standard sections with localised labels. Then come the entries the base class derives from the
' form's controls. Initialise_Restrictions chains the two steps and returns False as soon as
' either one fails. Every row goes into the base class's _dtHabilitations table, and each row's
' position in the standard list decides its id.
Imports ReflexClient.Common
Imports CalreVo.Controls

''' <summary>
''' Classe "de base" pour gérer la liste des habilitations 
''' </summary>
Public Class claWinProfilChampSociete
    Inherits claWinProfilChamp




    ''' <summary>
    ''' The form is only forwarded to the base constructor, together with eProfilTable.soc and a
    ''' third argument of 0.
    ''' </summary>
    Public Sub New(ByVal p_Bag As claBag, ByVal p_IdProfil As Integer, ByRef p_Form As System.Windows.Forms.Form)
        MyBase.New(p_Bag, p_IdProfil, 0, eProfilTable.soc, p_Form)


    End Sub

    ''' <summary>
    ''' Création de la liste des habilitations possibles
    ''' </summary>

    Public Overrides Function Initialise_Restrictions() As Boolean
        ' The standard rows must be added first so that they hold the ids starting at
        ' _IndiceNumerotation, ahead of the control rows.
        If Not (Creation_Restrictions()) Then Return False

        If Not (Creation_Restrictions_Control()) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Création de la liste des habilitaions standard : on insère uniquement les rubriques standards de la fiche société
    ''' </summary>
    Private Function Creation_Restrictions() As Boolean
        ' Ids run consecutively from _IndiceNumerotation. With a start value of N, Dénomination
        ' sociale gets N and Infos financières, the twenty-third row, gets N+22. Adding a row in
        ' the middle shifts the ids of every row below it.
        Dim id As Integer = MyBase._IndiceNumerotation
        Dim myRow As DataRow
        myRow = MyBase._dtHabilitations.NewRow


        'introduction de type ligne dans datatable habilitation
        myRow("id") = id
        ' Labels are fetched by resource key, with the French text as the fallback when the key
        ' has no translation.
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0015", "Dénomination sociale")
        ' Dénomination sociale and Adresse are the only rows that set opt_invisible explicitly.
        ' The rest keep the column default.
        myRow("opt_invisible") = False
        MyBase._dtHabilitations.Rows.Add(myRow)


        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        ' Groupe directly follows Dénomination, so its id is the start value plus 1, and Mémo
        ' groupe gets plus 2.
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0016", "Groupe")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1996", "Mémo groupe")
        MyBase._dtHabilitations.Rows.Add(myRow)


        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1989", "Adresse")
        ' Adresse is the fourth row, with id start + 3.
        myRow("opt_invisible") = False
        MyBase._dtHabilitations.Rows.Add(myRow)


        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1990", "Téléphones, fax, emails")
        MyBase._dtHabilitations.Rows.Add(myRow)


        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0241", "Secteur géographique")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        ' Validité is the seventh row (start + 6), and Dernier état follows at start + 7.
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1095", "Validité")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0019", "Dernier état")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0277", "Catégorie")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0236", "Secteur d'activité")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        ' Each memo entry is placed right after the field it belongs to: secteur d'activité here,
        ' and likewise groupe and origine contact.
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1997", "Mémo secteur d'activité")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0221", "Ambiance")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0018", "Potentiel")
        MyBase._dtHabilitations.Rows.Add(myRow)


        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        ' Commerciaux is the fourteenth row, with id start + 13.
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0839", "Commerciaux")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0240", "Correspondant interne")
        MyBase._dtHabilitations.Rows.Add(myRow)


        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        ' This row uses the same resource key, _#1992, as the établissement list, but there it is
        ' the seventh row and here the sixteenth. The same label therefore gets different ids in
        ' the two lists.
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1992", "Mode de réglement et échéance")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0234", "Forme juridique")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0235", "Origine contact")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1998", "Mémo origine contact")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        ' Code SIRET is the twentieth row here and the ninth in the établissement list, so an id
        ' does not identify the same section across the two lists.
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1994", "Code SIRET")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0487", "Code NAF")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1995", "Effectif")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        ' Last standard row, with id start + 22. New sections appended after it leave every
        ' existing id unchanged.
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1999", "Infos financières")
        MyBase._dtHabilitations.Rows.Add(myRow)

        ' There is no failure path, so the result is always True.
        Return True

    End Function


    ''' <summary>
    ''' Création de la liste des habilitations liée aux champs des conrols
    ''' </summary>
    Private Function Creation_Restrictions_Control() As Boolean
        ' Uses the same generic base routine as the établissement form for the control-derived
        ' entries.
        Return Creation_Restriction_Control_Generique()

    End Function


End Class
