' Provides data access for one ERP variant on top of claDataERPAbstract: it reads the company,
' environment and per-cube version, fills parameter lists into datasets, and resolves parameter
' labels. Init_Societe_ERP sets _societeCode, which most later query text embeds, so it has to
' succeed before the list, label and version methods are used. Label lookups report through the
' shared _parameterActive and _parameterLabel fields rather than their Boolean return, which only
' signals whether the query ran. Descriptor rows are loaded once into _dsDescripteur and reused by
' both measure methods. Failures are logged through f_Catch_Error and reported as False.
Imports CalreVo.Data
Imports ReflexClient.Common

Partial Public Class claDataERPPrileza
    Inherits claDataERPAbstract

    ''' <summary>
    ''' Descriptor cache shared by Get_Libelle_Mesure and Fill_Liste_Mesures_ERP. It is assigned
    ''' before its rows are loaded, so after a failed load later calls find it set and do not retry.
    ''' </summary>
    Private _dsDescripteur As DataSet = Nothing

#Region " New DataERP"

    Public Sub New()
        ' -1 is passed on as the environment id when none is given.
        Me.New(-1)
    End Sub

    Public Sub New(ByVal p_Id_Env As Integer)
        MyBase.New(p_Id_Env)
        ' Runs after the base constructor, so the per-cube version dictionaries it writes into
        ' already exist.
        Init_Versions_DevTools()
    End Sub

	''' <summary>
	''' Builds a "select * from" query by appending the company code and then the table name
	''' directly, and fills the result into ds. It shares one error key for every list, with the
	''' table name as context.
	''' </summary>
	Private Function Fill_Liste_Table(ByVal ds As dsParamERP0, ByVal p_Table As String) As Boolean

		Dim oAdapter As claDataAdapter = _oDataObjectProvider.NewDataAdapter()

		oAdapter.SelectText = "select * from "
		oAdapter.SelectText = oAdapter.SelectText & ""
		oAdapter.SelectText = oAdapter.SelectText & "" & _societeCode & ""
		oAdapter.SelectText = oAdapter.SelectText & "" & p_Table & ""
		oAdapter.AddTableMappings("")

		If oAdapter.Fill(ds) = False Then
			f_Catch_Error(oAdapter.ErrorMsg, oAdapter.SelectText, "Error_Access_Paradox", p_Table)
			Return False
		End If
		Return True

	End Function

	' Préfixe des versions de base de l'ERP
	Private Const cPREFIXE_VERSION_ERP_PRILEZA As String = "VS7"

	' Lire dans le DataSet les codes et libellés d'une table de paramètres de la société (table "parametre")
	Private Function Load_Liste_Of(ByVal ds As DataSet, ByVal p_Table As String, ByVal p_ColonneCle As String) As Boolean

		' CODE is aliased to COD so the DataTable filters "COD LIKE ..." in the measure methods
		' can run against these rows. Rows flagged NFOIS 9 are excluded, and the rows land in the
		' "parametre" table through the mapping.
		Dim da As claDataAdapter = _oDataObjectProvider.NewDataAdapter()

		da.SelectText = "SELECT CODE AS COD, LIB FROM TABREPAL WHERE NFOIS <> 9 AND SOC = @SOC AND IDTABLE = @IDTABLE AND CODE = @CODE ORDER BY CODE"
		da.AddSelectParameter("@SOC", "SOC", eDataType.String, False)
		da.AddSelectParameter("@IDTABLE", "IDTABLE", eDataType.String, False)
		da.AddSelectParameter("@CODE", "CODE", eDataType.String, False)
		da.SelectParameters("@SOC") = _societeCode
		da.SelectParameters("@IDTABLE") = p_Table
		da.SelectParameters("@CODE") = p_ColonneCle
		da.AddTableMappings("parametre")

		If Not da.Fill(ds) Then
			' Both the table and the key column are logged so a failing parameter set can be
			' identified.
			f_Catch_Error(da.ErrorMsg, da.SelectText, "Erreur au chargement des parametres", p_Table & " sur colonne " & p_ColonneCle)
			Return False
		End If

		Return True

	End Function

	' Libellé de la mesure générique numéro p_NumMesure, lu dans les paramètres chargés
	Private Function Get_Libelle_Mesure(ByVal p_NumMesure As Integer) As Boolean

		' Outputs are reset first, so a failed load or a lack of matching rows leaves the
		' parameter inactive with an empty label.
		_parameterActive = False
		_parameterLabel = ""

		If Not Init_Dataset_Descripteur() Then Return False

		' In a DataTable expression only % and * are wildcards, so the underscore is literal. For
		' p_NumMesure 5 the filter keeps codes starting with "5_", which excludes "51_".
		For Each oLigne As DataRow In _dsDescripteur.Tables("parametre").Select(String.Format("COD LIKE '{0}_%'", p_NumMesure))
			Dim sMesure As String = CStr(oLigne(1))
			' LIB values of 20 characters or fewer carry no label and are skipped. For a
			' 26-character LIB the label is its last 6 characters, and the first qualifying row
			' wins.
			If sMesure.Length <= 20 Then Continue For
			_parameterActive = True
			_parameterLabel = sMesure.Substring(20)
			Return True
		Next

		' No match is still a successful lookup; only the outputs show the parameter is absent.
		Return True

	End Function

	''' <summary>
	''' Lazily creates the descriptor DataSet on the first call and returns True at once on later
	''' calls. The load itself goes through Load_Liste_Of into the "parametre" table.
	''' </summary>
	Private Function Init_Dataset_Descripteur() As Boolean

		If _dsDescripteur Is Nothing = False Then
			Return True
		End If

		_dsDescripteur = New DataSet

		Dim dtDescripteur As DataTable

		' An empty "#TREEFAMILY" table is added beside the loaded one.
		dtDescripteur = New DataTable("#TREEFAMILY")
		_dsDescripteur.Tables.Add(dtDescripteur)

		If Load_Liste_Of(_dsDescripteur, "#PROGRAM", "#ALLPARAMS") = False Then
			Return False
		End If

		Return True

	End Function

#End Region

#Region " Controle version ERP "

	''' <summary>
	''' An empty version returns -1 without calling the base. The minimum and maximum are copied
	''' before any prefix handling, and the base comparison receives those copies. For a version
	''' starting with "VS7", such as "VS7123", the base sees "123". The caller's minimum is
	''' rewritten through ByRef to "VS7" plus its text from the fourth character on, which needs at
	''' least three characters.
	''' </summary>
	Public Overrides Function ControleVersionBaseERP(ByVal p_Version_ERP As String, ByRef p_Version_Minimale As String, ByRef p_Version_Maximale As String) As Integer

		Dim CF_Version_minimale As String
		Dim CF_Version_maximale As String

        If p_Version_ERP.Length = 0 Then
            Return -1
        End If

		CF_Version_minimale = p_Version_Minimale
		CF_Version_maximale = p_Version_Maximale

		If p_Version_ERP.StartsWith(cPREFIXE_VERSION_ERP_PRILEZA) Then
			p_Version_ERP = "" & p_Version_ERP.Substring(3)
			p_Version_Minimale = cPREFIXE_VERSION_ERP_PRILEZA & p_Version_Minimale.Substring(3)
		End If

		Return MyBase.ControleVersionBaseERP(p_Version_ERP, CF_Version_minimale, CF_Version_maximale)

	End Function

#End Region

#Region " Descripteur "

	''' <summary>
	''' Decides by numeric enum value. 12, 14–16, 21, 22, 25, 26, 39 and 101–103 are importable. The
	''' explicit list 13, 17–20 and 23–24 gives the same False as any other value.
	''' </summary>
	Public Overrides Function Test_Table_Importable(ByVal p_Id_Table As eSchemaTable) As Boolean

		Select Case p_Id_Table

            Case 13, 17 To 20, 23, 24

                Return False

			Case 12, 14, 15, 16, 21, 22, _
				25, 26

				Return True

			Case 39

				Return True

			Case 101 To 103

				Return True

			Case Else
				Return False

		End Select

	End Function

#End Region

#Region " Import "

	''' <summary>
	''' Each Fill_Liste_* override below only picks the table file that Fill_Liste_Table reads for
	''' the current company.
	''' </summary>
	Public Overrides Function Fill_Liste_Categorie(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "ACTION.DB")
	End Function

	Public Overrides Function Fill_Liste_Origine(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "ACTIONOR.DB")
	End Function

	Public Overrides Function Fill_Liste_Sect_activite(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "SERVICE.DB")
	End Function

	Public Overrides Function Fill_Liste_Commercial(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "REPRESEN.DB")
	End Function

    Public Overrides Function Fill_Liste_Suivi_affaire(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "SUIVI.DB")
    End Function

	Public Overrides Function Fill_Liste_Sect_geo(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "SECTEUR.DB")
	End Function

	Public Overrides Function Fill_Liste_Mode_Reglement(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "GESTCONT.DB")
	End Function

	Public Overrides Function Fill_Liste_Echeance(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "INTERVEN.DB")
	End Function

    Public Overrides Function Fill_Liste_Validite(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "VALIDITE.DB")
    End Function

    Public Overrides Function Fill_Liste_Titre(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "TYPETITR.DB")
    End Function

    Public Overrides Function Fill_Liste_Civilite(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "CIVILITE.DB")
    End Function

    Public Overrides Function Fill_Liste_Forme_juridi(ByVal ds As dsParamERP0) As Boolean
        Return Fill_Liste_Table(ds, "FORMEJUR.DB")
    End Function

	''' <summary>
	''' Turns descriptor codes into measure rows. For the abbreviation "ven" the filter keeps codes
	''' starting with "VEN_".
	''' </summary>
	Public Overrides Function Fill_Liste_Mesures_ERP(ByVal dt As dsMesureConfig.dtMesureDataTable, _
				ByVal p_AbreviationTableCube As String, _
				ByVal p_AbreviationCube As String) As Boolean
		'
		Dim sFiltre As String = "COD LIKE '" & p_AbreviationTableCube.ToUpper & "_%'"
		Dim iPosition As Integer
		Dim sLigne As String
		Dim oMesure As dsMesureConfig.dtMesureRow
		Dim iIndex As Integer

		If Init_Dataset_Descripteur() = False Then
			Return False
		End If

		For Each oLigne As DataRow In _dsDescripteur.Tables("parametre").Select(sFiltre)

			sLigne = CStr(oLigne.Item(0))

			' The "A.000" marker must start after position 10 and must not be the last character,
			' or the row is skipped.
			iPosition = sLigne.IndexOf("A.000")

			If iPosition <= 10 Then
				Continue For
			End If

			If iPosition >= sLigne.Length - 1 Then
				Continue For
			End If

			' Val reads the three characters at positions 8–10 and stops at the first non-digit.
			' For "VEN_ABCD005_A.000Total" the index is 5, and 0 or anything over 100 is skipped.
			iIndex = CInt(Val(sLigne.Substring(8, 3)))

			If iIndex < 1 OrElse 100 < iIndex Then
				Continue For
			End If

			oMesure = dt.InitNewRow()
			oMesure.Index = CShort(iIndex)

			' The name starts three characters past the start of the marker, so the example above
			' gives "00Total".
			oMesure.LongName = sLigne.Substring(iPosition + 3).Trim

			oMesure.ShortName = oMesure.LongName

			oMesure.SetFieldName_Mesure_ERP()

			' Rows.Contains looks up the table's primary key. Only the first code producing a
			' given field name is added, and later duplicates are dropped.
			If dt.Rows.Contains(oMesure.FieldName) = True Then
				Continue For
			End If

			dt.Rows.Add(oMesure)

		Next

		Return True

	End Function

	''' <summary>
	''' Generic measures are resolved from the cached descriptor, and every other parameter goes
	''' through a direct query. The result is read from _parameterActive and _parameterLabel.
	''' </summary>
	Public Overrides Function Get_Libelle_Parametre(ByVal p_ParametreERP As eParametreERP, _
		ByVal p_Indice As Integer) As Boolean

		Dim CF_ReturnCode As Boolean

		Select Case p_ParametreERP

			Case eParametreERP.Génériques

				CF_ReturnCode = Get_Libelle_Mesure(p_Indice)

            Case Else
				CF_ReturnCode = Get_Libelle_Simple(p_ParametreERP, p_Indice)

		End Select

		Return CF_ReturnCode

	End Function

    ''' <summary>
    ''' Chooses a primary query and, for some parameters, a fallback query. It runs the primary
    ''' query, runs the fallback only if execution fails, and then maps the scalar result onto the
    ''' shared label fields.
    ''' </summary>
    Private Function Get_Libelle_Simple(ByVal p_ParametreERP As eParametreERP, ByVal p_Indice As Integer) As Boolean

        Dim sRequeteSuivante As String
        Dim oCommande As claDataCommand

        sRequeteSuivante = ""

        Init_Erreur()

        oCommande = _oDataObjectProvider.NewDataCommand()

        Select Case p_ParametreERP

            Case eParametreERP.Activité, _
                 eParametreERP.Commercial, _
                 eParametreERP.Interlocuteur, _
                 eParametreERP.Générique, _
                 eParametreERP.Generique

                ' Index 10 is looked up as type 0 in GENERIQ.DB.
                If p_Indice = 10 Then
                    p_Indice = 0
                End If

                oCommande.CommandText = String.Format("select LIBELLE from GENERIQ.DB where TYPE = {0}", p_Indice)

            Case eParametreERP.Pays

                oCommande.CommandText = String.Format("select TITRPAY from PAYS.DB " _
                        & " where CODPAY = {0}", p_Indice)

            ' These cases pair a VARIABLE = 1 (or 2 for pieces) query with a fallback covering a
            ' range of VARIABLE values.
            Case eParametreERP.OrigineActivité
                oCommande.CommandText = Get_Requete_Libelle(1, "ACTIVITE.DB", True)
                sRequeteSuivante = Get_Requete_Libelle(1, "ACTIVITE.DB", False)

            Case eParametreERP.DevisePrincipale
                oCommande.CommandText = Get_Requete_Libelle(4, "PARAMSOC.DB", True)
                sRequeteSuivante = Get_Requete_Libelle(4, "PARAMSOC.DB", False)

            Case eParametreERP.DevisePays
                oCommande.CommandText = Get_Requete_Libelle(7, "PARAMSOC.DB", True)
                sRequeteSuivante = Get_Requete_Libelle(7, "PARAMSOC.DB", False)

            Case eParametreERP.DeviseEnglobante
                ' Unlike the other currency cases, the bare condition text is used as the command
                ' here, without a select prefix.
                oCommande.CommandText = Get_Condition_Libelle(10, "PARAMSOC.DB", True)
                sRequeteSuivante = Get_Condition_Libelle(10, "PARAMSOC.DB", False)

            Case eParametreERP.FormeJuridique
                oCommande.CommandText = Get_Requete_Libelle(1, "FORMEJUR.DB", True)
                sRequeteSuivante = Get_Requete_Libelle(1, "FORMEJUR.DB", False)

            Case eParametreERP.CodeGeoClient
                oCommande.CommandText = Get_Requete_Libelle(1, "CODEGEO.DB", True)
                sRequeteSuivante = Get_Requete_Libelle(1, "CODEGEO.DB", False)

            Case eParametreERP.OrigineProspectClient
                oCommande.CommandText = Get_Requete_Libelle(31, "ACTPROPO.DB", True)
                sRequeteSuivante = Get_Requete_Libelle(31, "ACTPROPO.DB", False)

            Case eParametreERP.OriginePiece
                oCommande.CommandText = Get_Condition_Piece(1, "ACTPROPO.DB", True)
                sRequeteSuivante = Get_Condition_Piece(1, "ACTPROPO.DB", False)

            Case eParametreERP.CategorieFacture
                oCommande.CommandText = Get_Condition_Piece(19, "ACTPROPO.DB", True)
                sRequeteSuivante = Get_Condition_Piece(19, "ACTPROPO.DB", False)

            Case eParametreERP.TypeTitre
                ' Compares CODTITRE with the company code; p_Indice is not used in this case.
                oCommande.CommandText = "select CODTITRE, TITRE from TYPETITR.DB " _
                        & "where CODTITRE = " & _societeCode

            Case eParametreERP.ModeRèglement, eParametreERP.Echéance, eParametreERP.LibreRTF
                ' Returns before any query runs, leaving _parameterActive and _parameterLabel
                ' unchanged.
                Return False

            Case Else
                ' Delegated entirely to the base class, so the command built above is never
                ' executed.
                Return MyBase.Get_Libelle_Parametre(p_ParametreERP, p_Indice)

        End Select

        ' The fallback runs only when execution fails. A query that succeeds with no row goes
        ' straight to the NotFound handling below.
        If oCommande.ExecuteScalar = False Then

            If String.IsNullOrEmpty(sRequeteSuivante) Then
                f_Catch_Error(oCommande.ErrorMsg, oCommande.CommandText, "Get_Libelle_Deutal_Disp", CStr(p_ParametreERP) & ", " & CStr(p_Indice))
                Return False
            End If

            oCommande.CommandText = sRequeteSuivante

            If oCommande.ExecuteScalar = False Then
                f_Catch_Error(oCommande.ErrorMsg, oCommande.CommandText, "Get_Libelle_Deutal_Disp", CStr(p_ParametreERP) & ", " & CStr(p_Indice))
                Return False
            End If

        End If

        If oCommande.NotFound = False Then

            ' A label that is blank after trimming counts as inactive. Otherwise only trailing
            ' spaces are removed.
            If oCommande.Result.ToString.Trim.Length Then
                _parameterActive = True
                _parameterLabel = oCommande.Result.ToString.TrimEnd()
            Else
                _parameterActive = False
                _parameterLabel = ""
            End If

        Else
            _parameterActive = False
            _parameterLabel = ""
        End If

        Return True

    End Function


	''' <summary>
	''' Prefixes the condition from Get_Condition_Libelle with "select LIBELLE from".
	''' </summary>
	Private Function Get_Requete_Libelle(ByVal p_NumTable As Integer, ByVal p_NomTable As String, _
		ByVal p_Premier As Boolean) As String

		Return String.Format("select LIBELLE from {0}", Get_Condition_Libelle(p_NumTable, p_NomTable, p_Premier))

	End Function

	''' <summary>
	''' The first form matches VARIABLE 1. The second spans 2 through p_NumTable + 2, so for table 4
	''' and company 3 it gives "TABLE4 = 'PARAMSOC.DB' AND COMPANY = 3 AND VARIABLE &gt; 1 and
	''' VARIABLE &lt;= 6".
	''' </summary>
	Private Function Get_Condition_Libelle(ByVal p_NumTable As Integer, ByVal p_NomTable As String, ByVal p_Premier As Boolean) As String

		If p_Premier = True Then

			Return String.Format("TABLE{0} = '{1}' AND COMPANY = {2} AND VARIABLE =1", _
				p_NumTable, p_NomTable, _societeCode)

		Else

			Dim iVariableMax As Integer = p_NumTable + 2

			Return String.Format("TABLE{0} = '{1}' AND COMPANY = {2} AND VARIABLE > 1 and VARIABLE <= {3}", _
				p_NumTable, p_NomTable, _societeCode, iVariableMax)

		End If

	End Function

	''' <summary>
	''' Placeholders map {0} to p_Alias, {1} to p_Valeur, {2} to the company code and {3} to
	''' p_Texte. The call (…, 1, 2) therefore reads ALIAS1 between 2 and the company code.
	''' </summary>
	Private Function Get_Requete_Alias(ByVal p_Texte As String, ByVal p_Alias As Integer, ByVal p_Valeur As Integer) As String

		Return String.Format("select ALIAS{0} from !LABELS_ACTIVITE " _
			& "where ALIAS{0} between {1} and {2} " _
			& "and company = {3}", _
			p_Alias, p_Valeur, _societeCode, p_Texte)

	End Function

	''' <summary>
	''' Like Get_Condition_Libelle, but the first form matches VARIABLE 2 and the second spans 15
	''' through p_NumTable + 14. For table 19 that is 15 to 33.
	''' </summary>
	Private Function Get_Condition_Piece(ByVal p_NumTable As Integer, ByVal p_NomTable As String, ByVal p_Premier As Boolean) As String

		If p_Premier = True Then

			Return String.Format("TABLE{0} = '{1}' AND COMPANY = {2} AND VARIABLE =2", _
				p_NumTable, p_NomTable, _societeCode)

		Else

			Dim iVariableMax As Integer = p_NumTable + 14

			Return String.Format("TABLE{0} = '{1}' AND COMPANY = {2} AND VARIABLE > 14 AND VARIABLE <= {3}", _
				p_NumTable, p_NomTable, _societeCode, iVariableMax)

		End If

	End Function

#End Region

#Region " Version DevTools "

	''' <summary>
	''' Each of the eight cube types gets its own minimum version, and all of them share one
	''' maximum.
	''' </summary>
	Private Sub Init_Versions_DevTools()

		Dim typeCube As eTypeCube

		typeCube = eTypeCube.DEVIS
		_versionMinimaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMinimale_dev
		_versionMaximaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMaximale

		typeCube = eTypeCube.COMMANDES
		_versionMinimaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMinimale_cde
		_versionMaximaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMaximale

		typeCube = eTypeCube.FACTURES
		_versionMinimaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMinimale_fac
		_versionMaximaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMaximale

		typeCube = eTypeCube.ACHATS
		_versionMinimaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMinimale_ach
		_versionMaximaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMaximale

		typeCube = eTypeCube.SUIVI_COMMERCIAL
		_versionMinimaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMinimale_scf
		_versionMaximaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMaximale

		typeCube = eTypeCube.PRODUCTION
		_versionMinimaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMinimale_pro
		_versionMaximaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMaximale

		typeCube = eTypeCube.LIVRAISONS
		_versionMinimaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMinimale_liv
		_versionMaximaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMaximale

		typeCube = eTypeCube.AFFAIRES
		_versionMinimaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMinimale_aff
		_versionMaximaleErp(typeCube) = claDataBaseScripts.VersionBasePrilezaMaximale

	End Sub

#End Region

#Region " Init ERP "

    ''' <summary>
    ''' The cube enum is turned into a number and used as the COMPANY filter. The column read is
    ''' VERSION followed by the company code, so Init_Societe_ERP must run first. The trimmed result
    ''' is stored per cube, and a missing row returns False without logging.
    ''' </summary>
    Public Overrides Function Init_Version_ERP(ByVal p_TypeCube As eTypeCube) As Boolean

        Dim sTypeCube As String
        Dim oCommande As claDataCommand
        Dim dTypeCube As Double

        Dim CF_claDataBaseScripts_temp As New claDataBaseScripts()

        Init_Erreur()

        oCommande = _oDataObjectProvider.NewDataCommand()

        dTypeCube = Val(p_TypeCube)
        sTypeCube = dTypeCube.ToString("")

        oCommande.CommandText = "select VERSION" & _societeCode & " from #STRUCTURE where COMPANY = " & sTypeCube & ""

        If oCommande.ExecuteScalar = False Then
            f_Catch_Error(oCommande.ErrorMsg, oCommande.CommandText, "Get_Version_ERP", "")
            Return False
        End If

        If oCommande.NotFound Then
            Return False
        End If

        _versionErp(p_TypeCube) = oCommande.Result.ToString.TrimEnd()

        Return True

    End Function

    ''' <summary>
    ''' The code is stored before the query because the command text is built from it. If no row is
    ''' found the code is cleared again, so later queries do not run with an unverified company.
    ''' </summary>
    Public Overrides Function Init_Societe_ERP(ByVal p_Cod_Societe_ERP As String) As Boolean

        Dim oCommande As claDataCommand

        Init_Erreur()

        _societeCode = p_Cod_Societe_ERP
        _companyName = ""

        oCommande = _oDataObjectProvider.NewDataCommand()

        oCommande.CommandText = "" & _societeCode & ""

        If oCommande.ExecuteScalar = False Then
            f_Catch_Error("" & oCommande.ErrorMsg, oCommande.CommandText, "", "")
            Return False
        End If

        If oCommande.NotFound Then
            _societeCode = ""
            Return False
        End If

        _companyName = oCommande.Result.ToString.TrimEnd()

        Return True

    End Function

    Public Overrides Function Init_Environnement_ERP() As Boolean

        Dim oCommande As claDataCommand
        Dim sValeur As String

        Init_Erreur()

        ' Both ids start at -1, so any failure below leaves them at that value.
        _idEnvDistant = -1
        _idEnvErp = -1

        oCommande = _oDataObjectProvider.NewDataCommand()

        oCommande.CommandText = Get_Requete_Alias("", 1, 2)

        If oCommande.ExecuteScalar = False Then
            f_Catch_Error(oCommande.ErrorMsg, oCommande.CommandText, "", "")
            Return False
        End If

        If oCommande.NotFound Then
            ' A missing row clears the error message instead of logging, so callers see False with
            ' no error text.
            _ErrorMsg = ""
            Return False
        End If

        sValeur = oCommande.Result.ToString

        If String.IsNullOrWhiteSpace(sValeur) Then
            f_Catch_Error("", oCommande.CommandText, "", "")
            Return False
        End If

        ' Values that do not parse as a Short are rejected and logged. After this check both ids
        ' take the same integer result.
        If Short.TryParse(sValeur, _idEnvDistant) = False Then
            f_Catch_Error("" & sValeur & "", oCommande.CommandText, "", "")
            Return False
        End If

        _idEnvDistant = CInt(oCommande.Result)
        _idEnvErp = CInt(oCommande.Result)

        Return True

    End Function

#End Region

#Region " Fill_Listes "

	''' <summary>
	''' The dataset's existing tables are all cleared, so ds then holds only "#SOCIETES". That table
	''' pairs each company code with its name through a join on the code, ordered by code.
	''' </summary>
	Public Overrides Function Fill_Liste_CodeLibelle_Societe(ByVal ds As DataSet) As Boolean

		Dim bResultat As Boolean
        Dim oAdapter As claDataAdapter = _oDataObjectProvider.NewDataAdapter()

        Init_Erreur()

		ds.Tables.Clear()
		ds.Tables.Add("#SOCIETES")

		With oAdapter
			.SelectText = "SELECT DEUJETEXTE.DB.COMPTE, RSOC FROM DEUJETEXTE.DB, COMPAERAW.DB WHERE DEUJETEXTE.DB.COMPTE = COMPAERAW.DB.CODSOC"
			.SelectText = .SelectText & " ORDER BY COMPTE"
			.AddTableMappings("#SOCIETES")

			If .Fill(ds) = False Then
				f_Catch_Error(.ErrorMsg, .SelectText, "Error_Access_Paradox", _
						"")
				bResultat = False
				Return bResultat
			End If

		End With

		bResultat = True

		Return bResultat

	End Function

#End Region

End Class
