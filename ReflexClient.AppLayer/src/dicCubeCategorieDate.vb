' Holds a fixed table of contact categories, each with civil-year and fiscal-year labels in
' plural, short and singular forms; lookups upper-case the code first. The constructor fills the
' table once through Add_Categorie, which sends every entry through the overloaded Add so that
' each entry's Code matches its key. Select upper-cases a code, looks it up and stores the match
' in SelectedItem. Get_Libelle also overwrites SelectedItem on every call. Get_Libelle then picks
' one of six label properties, and the nested class's getters fall back to a broader label
' whenever the requested form is blank.
Imports ReflexClient.Common

''' <summary>
''' Categories qui indiquent que les contacts de la categories sont importés une date donnée
''' </summary>
''' <remarks></remarks>
Public Class dicCubeCategorieDate
    Inherits Dictionary(Of String, claCubeCategorieDate)

    ''' <summary>
    ''' Initialise une Nouvelle instance de <see cref="dicCubeCategorieDate"/>
    ''' </summary>
    ''' <param name="p_oBag">Une instance de <see cref="claBag"/></param>
    Public Sub New(ByVal p_oBag As claBag)

        ' Entries are loaded before anything can be selected, and SelectedItem is then cleared so
        ' a new instance reports no selection until Select runs.
        Add_Categorie(p_oBag)
        SelectedItem = Nothing

    End Sub

    ''' <summary>
    ''' Encapsule la categoire à <c>SelectedItem</c> 
    ''' </summary>
    ''' <value>La catégories</value>
    ''' <returns>Une instance de <see cref="claCubeCategorieDate"/></returns>
    ''' <remarks></remarks>
    Public Property SelectedItem As claCubeCategorieDate

    ''' <summary>
    ''' Determine si la catégorie du code <paramref name="p_Code"/> existe 
    ''' met à jour la propritété <c>SelectedItem</c> à la catégorie
    ''' </summary>
    ''' <param name="p_Code">Le code de la catégorie</param>
    ''' <returns><c>True</c> si la catégorie existe, sinon <see langword="False"/></returns>
    ''' <remarks></remarks>
    Public Function [Select](ByVal p_Code As String) As Boolean
#Disable Warning IDE0059 ' Valeur affectée ˆ Ia variable ' 1'  est inutile
        Dim bRet As Boolean = False
#Enable Warning IDE0059 ' Valeur affectée ˆ Ia variable ' 1'  est inutile

        Dim sTmp As String

        ' Upper-casing lets the lookup match the upper-case keys stored by Add_Categorie, so
        ' "tiers" finds TIERS. A key added through Add in lower case is never found here. A
        ' Nothing code throws NullReferenceException at ToUpper. p_Code is ByVal, so the caller's
        ' string keeps its case.
        sTmp = p_Code.ToUpper()
        p_Code = sTmp

        ' This ContainsKey is the shadowed version, which upper-cases again; the indexer below is
        ' the base one and relies on p_Code already being upper case.
        If ContainsKey(p_Code) Then

            SelectedItem = Item(p_Code)

            bRet = True
        Else

            ' A miss clears any earlier selection instead of keeping it, so SelectedItem always
            ' reflects the most recent Select call.
            SelectedItem = Nothing
            bRet = False

        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Indique si le <paramref name="p_Code"/> est dans la liste des catégories
    ''' </summary>
    ''' <param name="p_code">Le code à rechercher</param>
    ''' <returns><c>True</c> si le code <paramref name="p_Code"/> est dans la liste, sinon <c>False</c></returns>
    ''' <remarks></remarks>
    Public Shadows Function ContainsKey(ByVal p_code As String) As Boolean

        ' Shadows hides the base method only for callers holding a dicCubeCategorieDate reference.
        ' Code holding the object as a Dictionary(Of String, claCubeCategorieDate) calls the base
        ' ContainsKey, which compares case-sensitively with the default string comparer.
        Return MyBase.ContainsKey(p_code.ToUpper())

    End Function


    ''' <summary>
    ''' Retourne le libéllé associé à la catégorie
    ''' </summary>
    ''' <param name="p_code">Le code de la catégorie</param>
    ''' <param name="p_court">Indique si la forme court est demandée</param>
    ''' <param name="p_singulier">Indique si le singulier est demandée</param>
    ''' <param name="p_annee_civile">Indique si on doit retourner le libéllé associé à Année Civile sinon le libellé associé à l'Année Exercice</param>
    ''' <returns>Une chaine de caractère</returns>
    ''' <remarks>Les formes courtes ou sigulier sont optionnelles, si elles ne sont pas définies en retour la forme standard sera retournée</remarks>
    Public Function Get_Libelle(ByVal p_code As String, ByVal p_court As Boolean, ByVal p_singulier As Boolean, ByVal p_annee_civile As Boolean) As String

        ' Select is called for its side effect: on success SelectedItem holds the category read
        ' below, and on failure it becomes Nothing, so each call replaces any selection the caller
        ' had made.
        If [Select](p_code) Then
            If p_annee_civile Then
                ' In the short branch both values of p_singulier return the same short label, so
                ' the short form takes priority over the singular one. Each property read here may
                ' fall back itself: for ADHERENT, whose short labels are never assigned, a short
                ' civil request returns Libelle_Civil.
                If p_court Then
                    If p_singulier Then
                        Return Me.SelectedItem.Libelle_Civil_Court
                    Else
                        Return Me.SelectedItem.Libelle_Civil_Court
                    End If
                Else
                    If p_singulier Then
                        Return Me.SelectedItem.Libelle_Civil_Singulier
                    Else
                        Return Me.SelectedItem.Libelle_Civil
                    End If
                End If
            Else
                ' Fiscal-year short and singular properties fall back to their civil counterparts,
                ' not to Libelle_Exercice. For ADHERENT, with both short fields blank, p_court
                ' True and p_annee_civile False returns the civil label loaded from id_110 rather
                ' than the fiscal one from id_111.
                If p_court Then
                    If p_singulier Then
                        Return Me.SelectedItem.Libelle_Exercice_Court
                    Else
                        Return Me.SelectedItem.Libelle_Exercice_Court
                    End If
                Else
                    If p_singulier Then
                        Return Me.SelectedItem.Libelle_Exercice_Singulier
                    Else
                        Return Me.SelectedItem.Libelle_Exercice
                    End If
                End If
            End If
        Else
            ' Unknown codes return the caller's text unchanged and in its original case, and
            ' SelectedItem is Nothing afterwards.
            Return p_code
        End If

    End Function


    ''' <summary>
    ''' Writes the key into the entry's Code before storing the entry, so each entry carries its own
    ''' key. A Nothing value throws at the assignment. A duplicate key makes the base Add throw
    ''' ArgumentException after Code has already been overwritten. The key is stored exactly as
    ''' given, so it must be upper case for Select and ContainsKey to find it. Calls made through a
    ''' base-typed reference reach the base Add and leave Code unset.
    ''' </summary>
    Public Overloads Sub Add(ByVal key As String, ByVal value As claCubeCategorieDate)

        value.Code = key

        MyBase.Add(key, value)

    End Sub

    ''' <summary>
    ''' Builds twenty fixed entries with upper-case keys and adds each one through the overloaded
    ''' Add so that Code is set. Each assigned label is whatever Loc.GetText returns for the given
    ''' identifier and default text. Labels that are not assigned keep the empty string from the
    ''' entry constructor and are resolved by the property fallbacks.
    ''' </summary>
    Private Sub Add_Categorie(ByVal p_oBag As claBag)

        Dim sCode As String = "TIERS"
        Dim oValue As New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "id_17", "Tiers")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "Tiers Radiés")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "Tiers")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "id_18", "Tiers")

        oValue.Libelle_Exercice_Court = Loc.GetText(Asy.IdRes, "", "Tiers Radiés")
        oValue.Libelle_Exercice_Singulier = Loc.GetText(Asy.IdRes, "id_19", "Tiers")

        Add(sCode, oValue)


        sCode = "ADHERENT"
        ' Each category needs a new instance because Add stores the reference; reusing the
        ' previous object would make two keys share, and overwrite, the same labels.
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "id_110", "Adhérents")

        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "Tiers")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "id_111", "Adhérents")

        oValue.Libelle_Exercice_Singulier = Loc.GetText(Asy.IdRes, "id_19", "Tiers")
        Add(sCode, oValue)

        sCode = "CUSTOMER"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "id_100", "Clients")

        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "Tiers")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "id_101", "Clients")

        oValue.Libelle_Exercice_Singulier = Loc.GetText(Asy.IdRes, "id_19", "Tiers")
        Add(sCode, oValue)


        sCode = "PROSPECT"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "id_108", "Prospects")

        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "Tiers")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "id_109", "Prospects")

        oValue.Libelle_Exercice_Singulier = Loc.GetText(Asy.IdRes, "id_19", "Tiers")
        Add(sCode, oValue)

        sCode = "CATEGORIE_05"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "", "")

        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "Tiers")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "", "")

        oValue.Libelle_Exercice_Singulier = Loc.GetText(Asy.IdRes, "id_19", "Tiers")
        Add(sCode, oValue)

        sCode = "CATEGORIE_06"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "", "")

        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "Tiers")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "", "")

        oValue.Libelle_Exercice_Singulier = Loc.GetText(Asy.IdRes, "id_19", "Tiers")
        Add(sCode, oValue)

        ' SUPPLIER sets no fiscal plural or fiscal short label, so Libelle_Exercice returns
        ' Libelle_Civil and Libelle_Exercice_Court returns Libelle_Civil_Court. Only its fiscal
        ' singular form is set separately from the civil one.
        sCode = "SUPPLIER"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "id_114", "Fournisseurs")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "Founr.")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "Fournisseur")
        oValue.Libelle_Exercice_Singulier = Loc.GetText(Asy.IdRes, "", "Fourni.")
        Add(sCode, oValue)


        sCode = "INTERNAL"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "id_106", "Internes")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "Internes")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "Fournisseur")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "id_107", "Internes")
        oValue.Libelle_Exercice_Court = Loc.GetText(Asy.IdRes, "", "Intern.")
        oValue.Libelle_Exercice_Singulier = Loc.GetText(Asy.IdRes, "", "Fourni.")
        Add(sCode, oValue)

        sCode = "CATEGORIE_09"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "Informateur")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "Informateur")
        oValue.Libelle_Exercice_Singulier = Loc.GetText(Asy.IdRes, "", "Inform.")
        Add(sCode, oValue)


        sCode = "REFERRER"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "id_102", "Informateurs")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "Inform.")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "Informateur")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "id_103", "Informateurs")
        oValue.Libelle_Exercice_Court = Loc.GetText(Asy.IdRes, "", "Inform.")
        oValue.Libelle_Exercice_Singulier = Loc.GetText(Asy.IdRes, "", "Inform.")
        Add(sCode, oValue)

        ' CATEGORIE_11 to CATEGORIE_16 assign no fiscal labels at all, so every fiscal request for
        ' them resolves through the civil properties.
        sCode = "CATEGORIE_11"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "")
        Add(sCode, oValue)

        sCode = "CATEGORIE_12"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "")
        Add(sCode, oValue)

        sCode = "CATEGORIE_13"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "")
        Add(sCode, oValue)

        sCode = "CATEGORIE_14"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "")
        Add(sCode, oValue)

        sCode = "CATEGORIE_15"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "")
        Add(sCode, oValue)

        sCode = "CATEGORIE_16"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Court = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Civil_Singulier = Loc.GetText(Asy.IdRes, "", "")
        Add(sCode, oValue)

        ' PROVIDEDWORK, ID_116 and ID_118 assign only the two plural labels, so every short or
        ' singular request for them ends at Libelle_Civil.
        sCode = "PROVIDEDWORK"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "id_112", "Travail fourni")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "id_113", "Travail fourni")
        Add(sCode, oValue)

        sCode = "ID_116"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "id_117", "Contacts Connexes")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "id_117", "Contacts Connexes")
        Add(sCode, oValue)

        sCode = "ID_118"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "id_119", "Habilitations")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "id_119", "Habilitations")
        Add(sCode, oValue)

        sCode = "CATEGORIE_20"
        oValue = New claCubeCategorieDate
        oValue.Libelle_Civil = Loc.GetText(Asy.IdRes, "", "")
        oValue.Libelle_Exercice = Loc.GetText(Asy.IdRes, "", "")
        Add(sCode, oValue)


    End Sub

    ''' <summary>
    ''' Holds one category's six labels. Libelle_Civil is the base label and has no fallback. Every
    ''' other getter substitutes a broader label when its own backing field is Nothing, empty or
    ''' whitespace.
    ''' </summary>
    Public Class claCubeCategorieDate

        Public Sub New()

            ' Libelle_Civil is the end of every fallback chain, so starting it at the empty string
            ' keeps the getters from returning Nothing when the plural label is never set. The
            ' other fields fall back whether they hold an empty string or Nothing.
            Libelle_Civil = ""

            With Me

                .Libelle_Civil_Court = ""
                .Libelle_Civil_Singulier = ""
                .Libelle_Exercice = ""
                .Libelle_Exercice_Court = ""
                .Libelle_Exercice_Singulier = ""

            End With


        End Sub

        ''' <summary>
        ''' Set by the dictionary's Add to the entry's key, and stays Nothing if the entry is stored
        ''' any other way.
        ''' </summary>
        Public Property Code As String
        ''' <summary>
        ''' Le Libellé au pluriel
        ''' </summary>
        ''' <value>Une chaine de caractère</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Libelle_Civil As String

        Public Property Libelle_Civil_Court As String
            Get
                If String.IsNullOrWhiteSpace(Me.m_Libelle_Civil_Court) Then
                    Return Me.Libelle_Civil
                Else
                    Return Me.m_Libelle_Civil_Court
                End If
            End Get
            Set(ByVal value As String)
                Me.m_Libelle_Civil_Court = value
            End Set
        End Property

        Public Property Libelle_Civil_Singulier As String
            Get
                If String.IsNullOrWhiteSpace(Me.m_Libelle_Civil_Singulier) Then
                    Return Me.Libelle_Civil
                Else
                    Return Me.m_Libelle_Civil_Singulier
                End If
            End Get
            Set(ByVal value As String)
                Me.m_Libelle_Civil_Singulier = value
            End Set
        End Property


        ''' <summary>
        ''' Falls back directly to Libelle_Civil, not through any short or singular form.
        ''' </summary>
        Public Property Libelle_Exercice As String
            Get
                If String.IsNullOrWhiteSpace(Me.m_Libelle_Exercice) Then
                    Return Me.Libelle_Civil
                Else
                    Return Me.m_Libelle_Exercice
                End If
            End Get
            Set(ByVal value As String)
                Me.m_Libelle_Exercice = value
            End Set
        End Property

        ''' <summary>
        ''' Falls back to the civil short label, which can in turn fall back to Libelle_Civil. With
        ''' both short fields blank, this getter returns Libelle_Civil.
        ''' </summary>
        Public Property Libelle_Exercice_Court As String
            Get
                If String.IsNullOrWhiteSpace(Me.m_Libelle_Exercice_Court) Then
                    Return Me.Libelle_Civil_Court
                Else
                    Return Me.m_Libelle_Exercice_Court
                End If
            End Get
            Set(ByVal value As String)
                Me.m_Libelle_Exercice_Court = value
            End Set
        End Property

        ''' <summary>
        ''' Falls back to the civil singular label, which can in turn fall back to Libelle_Civil, so
        ''' an entry with no singular forms returns its plural civil label here.
        ''' </summary>
        Public Property Libelle_Exercice_Singulier As String
            Get
                If String.IsNullOrWhiteSpace(Me.m_Libelle_Exercice_Singulier) Then
                    Return Me.Libelle_Civil_Singulier
                Else
                    Return Me.m_Libelle_Exercice_Singulier
                End If
            End Get
            Set(ByVal value As String)
                Me.m_Libelle_Exercice_Singulier = value
            End Set
        End Property


        ''' <summary>
        ''' Backing fields for the fallback properties; reading them directly skips the fallback, so
        ''' a blank field stays blank.
        ''' </summary>
        Private m_Libelle_Civil_Court As String
        Private m_Libelle_Civil_Singulier As String
        Private m_Libelle_Exercice As String
        Private m_Libelle_Exercice_Court As String
        Private m_Libelle_Exercice_Singulier As String

    End Class

End Class
