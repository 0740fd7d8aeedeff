' Builds the list of permission entries for the établissement record form. It first adds a fixed
' set of standard sections, with labels from the localisation service, and then the entries the
' base class derives from the form's controls. Initialise_Restrictions runs these two steps in
' that order and stops at the first one that returns False. Both steps append to the base class's
' _dtHabilitations table, so the standard rows come before the control rows.
Imports ReflexClient.Common
Imports CalreVo.Controls

''' <summary>
''' Classe "de base" pour gérer la liste des habilitations 
''' </summary>
Public Class claWinProfilChampEtablissement
    Inherits claWinProfilChamp


    Public Sub New(ByVal p_Bag As claBag, ByVal p_IdProfil As Integer, ByVal p_Form As System.Windows.Forms.Form)
        ' Passes everything on to the base constructor with eProfilTable.etab as the table code;
        ' this subclass keeps no state of its own.
        MyBase.New(p_Bag, p_IdProfil, 100, eProfilTable.etab, p_Form)

    End Sub

    ''' <summary>
    ''' Création de la liste des habilitations possibles
    ''' </summary>

    Public Overrides Function Initialise_Restrictions() As Boolean
        ' The standard sections are added before the control-derived ones. Swapping the two calls
        ' would change the row order in _dtHabilitations.
        If Not (Creation_Restrictions()) Then Return False

        If Not (Creation_Restrictions_Control()) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Création de la liste des habilitaions standard : on insère uniquement les rubriques standards de la fiche établissement
    ''' </summary>
    Private Function Creation_Restrictions() As Boolean
        ' Ids run consecutively from _IndiceNumerotation in the order the rows are added. With a
        ' start value of 1, Dénomination sociale gets 1, Adresse gets 2 and Ambiance, the eleventh
        ' row, gets 11. Inserting or moving a row therefore renumbers every row after it.
        Dim id As Integer = MyBase._IndiceNumerotation
        Dim myRow As DataRow
        myRow = MyBase._dtHabilitations.NewRow


        'introduction de type ligne dans datatable habilitation
        myRow("id") = id
        ' Each label is looked up by resource key, and the French text is the fallback when no
        ' translation exists.
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0015", "Dénomination sociale")
        ' Only the first two rows set opt_invisible to False explicitly. The other nine keep
        ' whatever default the table column provides.
        myRow("opt_invisible") = False
        MyBase._dtHabilitations.Rows.Add(myRow)


        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1989", "Adresse")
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
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0081", "Type d'établissement")
        MyBase._dtHabilitations.Rows.Add(myRow)


        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1991", "Code ERP établissement")
        MyBase._dtHabilitations.Rows.Add(myRow)


        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1992", "Mode de réglement et échéance")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1993", "Contacts")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1994", "Code SIRET")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#1995", "Effectif")
        MyBase._dtHabilitations.Rows.Add(myRow)

        id = id + 1
        myRow = MyBase._dtHabilitations.NewRow
        myRow("id") = id
        myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0221", "Ambiance")
        MyBase._dtHabilitations.Rows.Add(myRow)

        ' The method has no failing path, so it always returns True; the Boolean result only feeds
        ' the early exit in Initialise_Restrictions.
        Return True

    End Function


    ''' <summary>
    ''' Création de la liste des habilitations liée aux champs des conrols
    ''' </summary>
    Private Function Creation_Restrictions_Control() As Boolean
        ' Delegates entirely to the shared base routine, so the établissement and société forms
        ' build their control entries in the same way.
        Return Creation_Restriction_Control_Generique()

    End Function


End Class
