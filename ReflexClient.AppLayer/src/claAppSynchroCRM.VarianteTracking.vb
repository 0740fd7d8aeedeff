Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot


    ''' <summary>
    ''' Server whose database name, followed by m_strDBSrvSynchroNom, forms m_strDBConnexionCRM in
    ''' isInit.
    ''' </summary>
    Dim m_objDBSrvSynchro As claDataBaseServeur

    Dim m_strDBSrvSynchroNom As String

    Dim m_strDBConnexionCRM As String
    ''' <summary>
    ''' m_bClientMAJRequise and m_bTesterIntegriteBase are raised by setRowValue when a value has to
    ''' be copied; m_bClientMAJEnvisage decides whether isInit's first texts are filled or left
    ''' empty.
    ''' </summary>
    Dim m_bClientMAJRequise As Boolean
    Dim m_bClientMAJEnvisage As Boolean
    Dim m_bConflitEstDetecte As Boolean
    Dim m_bTesterIntegriteBase As Boolean
    ''' <summary>
    ''' Accumulates one line per conflicting column and per old and new value, appended by
    ''' setRowValue and AjoutValeurTrackingData.
    ''' </summary>
    Dim m_strDescConflit As String


    '---------------------------------------------------------------
    'Val = isInit - verifie la presence des tables de synchronisation
    'dans la bdd du serveur
    '---------------------------------------------------------------
    Private Function isInit() As Boolean
        ' Checks, in a fixed order, that each synchronization table exists on the server, and
        ' returns False at the first missing one, so later checks and texts are skipped. After
        ' each successful check AjoutTexte is called with a number that rises from 10 to 90; no
        ' text follows the last table.
        Dim strMsgErr As String
        Dim strDBSrv_nom As String

        If m_bConflitEstDetecte Then
            strMsgErr = Loc.GetText(Asy.IdRes, "", "") & ar_strCRLF
        Else
            strMsgErr = Loc.GetText(Asy.IdRes, "", "") & ar_strCRLF
        End If

        ' The composed name is stored before any check, so m_strDBConnexionCRM is set even when
        ' the method returns False.
        strDBSrv_nom = m_objDBSrvSynchro.Srv_DataBaseName & "" & m_strDBSrvSynchroNom
        m_strDBConnexionCRM = strDBSrv_nom

        ' Up to the address table, the text is passed only when m_bClientMAJEnvisage is True, and
        ' an empty text otherwise.
        AjoutTexte(10, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        If Not isTableExiste(eSchemaTable.scb_info) Then
            Return False
        End If

        '----------------------------
        'Informations generales
        '----------------------------
        AjoutTexte(12, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        '----------------------------
        'Contact
        '----------------------------
        If Not isTableExiste(eSchemaTable.app_contact) Then Return False
        AjoutTexte(15, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        '----------------------------
        'Actions
        '-----------------------------
        If Not isTableExiste(eSchemaTable.act_activite) Then Return False
        AjoutTexte(20, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        '----------------------------
        'Produits
        '-----------------------------
        If Not isTableExiste(eSchemaTable.app_produit) Then Return False
        AjoutTexte(22, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        '----------------------------
        'Catalogues
        '-----------------------------
        If Not isTableExiste(eSchemaTable.app_catalogue) Then Return False
        AjoutTexte(25, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))


        '----------------------------
        'Utilisateurs
        '-----------------------------
        If Not isTableExiste(eSchemaTable.opr_utilisateur) Then Return False
        AjoutTexte(27, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        If Not isTableExiste(eSchemaTable.opr_service) Then Return False
        AjoutTexte(30, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        '---------------------------
        'Geo
        '-------------------------

        If Not isTableExiste(eSchemaTable.adr_pays) Then Return False
        AjoutTexte(32, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        If Not isTableExiste(eSchemaTable.adr_region) Then Return False
        AjoutTexte(34, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        If Not isTableExiste(eSchemaTable.adr_codepostal) Then Return False
        AjoutTexte(36, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        If Not isTableExiste(eSchemaTable.adr_ville) Then Return False
        AjoutTexte(38, CStr(IIf(m_bClientMAJEnvisage, strMsgErr & Loc.GetText(Asy.IdRes, "", ""), "")))

        If Not isTableExiste(eSchemaTable.adr_adresse) Then Return False
        ' From here on the text is always passed, whatever m_bClientMAJEnvisage holds.
        AjoutTexte(40, strMsgErr & Loc.GetText(Asy.IdRes, "", "").ToLower())

        '---------------------------
        ' ClassificationSynchro
        '-------------------------
        If Not isTableExiste(eSchemaTable.app_synchroclassification) Then Return False
        AjoutTexte(42, strMsgErr & Loc.GetText(Asy.IdRes, "", ""))

        '--------------------------------
        ' ClassificationElementSynchro
        '--------------------------------
        If Not isTableExiste(eSchemaTable.app_synchroelmclass) Then Return False
        AjoutTexte(45, strMsgErr & Loc.GetText(Asy.IdRes, "", ""))

        '--------------------------------
        ' ListeValeursSynchro
        '--------------------------------
        If Not isTableExiste(eSchemaTable.app_synchrovaleur) Then Return False
        AjoutTexte(47, strMsgErr & Loc.GetText(Asy.IdRes, "", ""))

        '-----------------------
        ' Affaires
        '-----------------------
        If Not isTableExiste(eSchemaTable.app_affaire) Then Return False
        AjoutTexte(50, strMsgErr & Loc.GetText(Asy.IdRes, "", ""))

        '--------------------------
        ' Offre
        '-------------------------
        If Not isTableExiste(eSchemaTable.app_offre) Then Return False
        AjoutTexte(52, strMsgErr & Loc.GetText(Asy.IdRes, "", ""))

        ''-------------------
        ''--Prospects
        ''------------------
        If Not isTableExiste(eSchemaTable.app_prospect) Then Return False
        AjoutTexte(55, strMsgErr & Loc.GetText(Asy.IdRes, "", ""))

        ''-------------
        '-- Clients
        ''-----------
        If Not isTableExiste(eSchemaTable.app_client) Then Return False
        AjoutTexte(60, strMsgErr & Loc.GetText(Asy.IdRes, "", ""))

        '---------------------------
        '--Fournisseurs / Partenaires
        '---------------------------
        If Not isTableExiste(eSchemaTable.app_fournisseur) Then Return False
        AjoutTexte(90, strMsgErr & Loc.GetText(Asy.IdRes, "", ""))

        ' Last check; the method returns True only once it passes.
        If Not isTableExiste(eSchemaTable.app_synchrozdoc) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Aligns one column of the origin row on the destination row. Values count as equal when both
    ''' are DBNull or their ToString texts match, so 12 and "12" are equal while Decimal 1.5 and
    ''' 1.50 are not. On a difference the destination value is copied into the origin row, both
    ''' update flags are raised and the conflict text gains a line for the column, then the old and
    ''' new values.
    ''' </summary>
    Private Sub setRowValue(newRowOrigine As DataRow, newRowDest As DataRow, colName As String, valDefaut As Object)
        Dim valueOrigine As Object
        Dim valueCmp As Object
        Dim isValueDifferentes As Boolean

        valueOrigine = newRowOrigine(colName)
        valueCmp = newRowDest(colName)
        isValueDifferentes = False

        If IsDBNull(valueOrigine) Then
            If Not IsDBNull(valueCmp) Then
                isValueDifferentes = True
            End If
        ElseIf IsDBNull(valueCmp) Then
            isValueDifferentes = True
        ElseIf valueOrigine.ToString() <> valueCmp.ToString() Then
            isValueDifferentes = True
        End If

        If Not isValueDifferentes Then
            Exit Sub
        End If

        ' Overwrites the origin value, which was kept in valueOrigine for the conflict text.
        newRowOrigine(colName) = valueCmp

        m_bTesterIntegriteBase = True
        m_bClientMAJRequise = True

        ' valDefaut.ToString() is called, so valDefaut must not be Nothing.
        m_strDescConflit &= Environment.NewLine & String.Format("", valDefaut.ToString(), colName)

        AjoutValeurTrackingData("", valueOrigine)

        AjoutValeurTrackingData("", valueCmp)
    End Sub

    ''' <summary>
    ''' Appends one value line to m_strDescConflit. DBNull gives an empty text; a value longer than
    ''' 200 characters is cut to its first 200, and the original length (350 for a 350-character
    ''' value) is passed to the format of the appended suffix.
    ''' </summary>
    Private Sub AjoutValeurTrackingData(strLibProp As String, value As Object)
        Dim strValue As String
        Dim iLongueur As Integer

        If IsDBNull(value) Then
            strValue = ""
        Else
            strValue = value.ToString()

            If (strValue.Length > 200) Then
                iLongueur = strValue.Length
                strValue = strValue.Substring(0, 200) + String.Format("", iLongueur)
            End If
        End If

        m_strDescConflit += Environment.NewLine + "" + strLibProp + "" + strValue
    End Sub

End Class
