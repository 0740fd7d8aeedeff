Imports System.IO
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public MustInherit Class claAppCubeAbstract
	Inherits claAppRoot

	''' <summary>
	''' Schema helper whose Init_TablesCube fills Tables, the collection of cube table names. Both
	''' the XML import and the XML export walk this collection.
	''' </summary>
	Private _oSchemaBase As New claAppSchemaBase

#Region "Properties"

	'Server Properties '
	'-------------------'
	Private _RepertoireXML As String

	''' <summary>
	''' Read by ImportXML_Config_Complete. It must hold a loaded dataset with at least one table
	''' before that method runs.
	''' </summary>
	Private _ds_Export_Config As DataSet

	''' <summary>
	''' Target folder of the current data export. ExportXML_Donnees rebuilds it on each call and
	''' deletes it when any table fails.
	''' </summary>
	Private _RepertoireExport_Donnees As String

	''' <summary>
	''' Flags as Required every field used as operand A or B of another field. Verifier_FROM follows
	''' the chain, so operands of operands are flagged too. The top-level rows themselves are not
	''' flagged by this pass.
	''' </summary>
	Private Sub Verifier_FROM_Champs(ByRef x As ReflexClient.Common.dsListeConfig.dtListeChampDataTable)
		Dim l1 As DataView = New DataView(x)
		l1.RowFilter = ""
		l1.Sort = ""
		For Each drv As DataRowView In l1
			Dim r As dsListeConfig.dtListeChampRow

			r = drv.Row

			'Vérifier que FROM est OK: 
			If r.OperandA.Length > 0 Then
				Verifier_FROM(x, r.OperandA)
			End If

			If r.OperandB.Length > 0 Then
				Verifier_FROM(x, r.OperandB)
			End If

		Next
	End Sub

	''' <summary>
	''' Finds the operand's row through the table's primary key and marks it Required. If that row
	''' is itself computed (non-empty Operat), it recurses into its own operands. For example, if C
	''' uses A and B and A uses X and Y, then A, B, X and Y are all flagged. An operand with no
	''' matching row is ignored.
	''' </summary>
	Private Sub Verifier_FROM(ByRef x As dsListeConfig.dtListeChampDataTable, ByVal operand As String)
		Dim r As dsListeConfig.dtListeChampRow

		r = x.Rows.Find(operand)
		If r IsNot Nothing Then
			r.Required = True

			If r.Operat.Length > 0 Then
				If r.OperandA.Length > 0 Then
					Verifier_FROM(x, r.OperandA)
				End If

				If r.OperandB.Length > 0 Then
					Verifier_FROM(x, r.OperandB)
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Adds one column to the first table of x for each field in y, then turns each column into a
	''' computed column.
	''' </summary>
	Private Sub Ajouter_Table_manquante(ByRef x As System.Data.DataSet, ByRef y As ReflexClient.Common.dsListeConfig.dtListeChampDataTable)

		Dim nouveauChamp As DataColumn
		Dim ligneCalcule As claDataColumnExpression

		'Construction des colonnes calculées
		'-----------------------------------
		Dim l1 As DataView = New DataView(y)
		l1.RowFilter = ""
		l1.Sort = ""
		' Every column is created before any Expression is set. This way an expression can refer
		' to any other field, whatever its place in the view.
		For Each drv As DataRowView In l1
			Dim r As dsListeConfig.dtListeChampRow

			r = drv.Row

			nouveauChamp = New DataColumn(r.FieldName, System.Type.GetType("System.String"))
			x.Tables(0).Columns.Add(nouveauChamp)
		Next

		For Each drv As DataRowView In l1
			Dim r As dsListeConfig.dtListeChampRow

			r = drv.Row

			nouveauChamp = x.Tables(0).Columns(r.FieldName)
			ligneCalcule = New claDataColumnExpression
			ligneCalcule.Operat = r.Operat
			ligneCalcule.OperandA = r.OperandA
			ligneCalcule.OperandB = r.OperandB
			ligneCalcule.Expression = r.Expression

			' Setting Expression makes the column computed from other columns of the same table.
			' Its values follow the operands instead of being stored.
			nouveauChamp.Expression = ligneCalcule.Construire_Expression()
		Next

	End Sub
#End Region

#Region "Import/Export XML"

	Public Sub ImportXML_Config_Complete()
		Dim _ligne As DataRow

		' Each row of the first table of _ds_Export_Config supplies nom_champ and ClientPath,
		' which are written through Registre_WriteKey_Env.
		For Each _ligne In _ds_Export_Config.Tables(0).Rows
			With _ligne

				'met à jour le fichier de registre avec le nom et le chemin des tables de config
				If .Item("DBLocation") = "" Then
					Registre_WriteKey_Env(.Item("nom_champ"), .Item("ClientPath"), False)
				ElseIf .Item("DBLocation") = "" Then
					Registre_WriteKey_Env(.Item("nom_champ"), .Item("ClientPath"), False)
				End If
			End With

		Next
	End Sub

	''' <summary>
	''' Exports every cube table listed by _oSchemaBase to its own XML file under a new folder. The
	''' export stops at the first table that fails.
	''' </summary>
	Public Function ExportXML_Donnees() As Boolean
		Dim bSuccess As Boolean = True
		Dim strPathFichier As String
		Dim _table As String


		f_Raz_indicateurs()

		' The folder name combines _RepertoireXML, the client database name and the current time.
		' This makes it depend on when the call is made.
		Me._RepertoireExport_Donnees = _RepertoireXML & " in " & _oDataCube.ClientDataBaseName & " : " & Now.ToString("HH:mm:ss")

		If Not Directory.Exists(_RepertoireExport_Donnees) Then

			Try
				Directory.CreateDirectory(_RepertoireExport_Donnees)
			Catch ex As Exception
				' A folder that cannot be created ends the export at once, with False and the
				' reason in _ErrorMsg.
				_ErrorMsg = "Echec creation répertoire xml : " & ex.Message
				ExportXML_Donnees = False
				Exit Function
			End Try
		End If

		_oSchemaBase.Init_TablesCube()

		For Each _table In _oSchemaBase.Tables.Values
			' Each table is written to <folder>\<table name>.xml.
			strPathFichier = _RepertoireExport_Donnees & "\" & _table & ".xml"
			bSuccess = ExportXML_Donnees_Table(_table, strPathFichier)
			If Not bSuccess Then Exit For
		Next

		' After a failure the whole folder and its contents are removed. Errors during deletion
		' are swallowed, so _ErrorMsg keeps the message of the table that failed.
		If Not bSuccess Then
			If My.Computer.FileSystem.DirectoryExists(_RepertoireExport_Donnees) Then
				Try
					My.Computer.FileSystem.DeleteDirectory(_RepertoireExport_Donnees, FileIO.DeleteDirectoryOption.DeleteAllContents)
				Catch ex As Exception

				End Try
			End If
		End If

		Return bSuccess

	End Function


	''' <summary>
	''' Progression de l'import des tables du cube : pourcentage et table en cours, annoncés aux fenêtres de
	''' progression par RafraichirFenetreProgression.
	''' </summary>
	Public Event RafraichirFenetreProgression As RafraichirFenetreProgressionEventHandler
	''' <summary>
	''' Both are ReadOnly auto-properties. ImportXML_Donnees writes their backing fields
	''' _PourcentageProgression and _EtatProgression before raising RafraichirFenetreProgression, so
	''' handlers read the values for the table about to load.
	''' </summary>
	Public ReadOnly Property PourcentageProgression As Integer
	Public ReadOnly Property EtatProgression As String = ""

	''' <summary>
	''' Charger dans les tables du cube leurs fichiers XML, cherchés dans le dossier donné puis dans les deux dossiers
	''' parents (spécifique, générique).
	''' </summary>
	Public Function ImportXML_Donnees(ByVal p_Repertoire As String, ByVal p_Repertoire_Parent1 As String, ByVal p_Repertoire_Parent2 As String) As Boolean
		Dim i As Integer = 0
		f_Raz_indicateurs()
		_oSchemaBase.Init_TablesCube()
		For Each _table As String In _oSchemaBase.Tables.Values
			' Integer division gives the share of tables already done. With 4 tables the event
			' reports 0, 25, 50 and 75, and it never reports 100. With no tables the loop body
			' never runs, so the division never happens.
			_PourcentageProgression = i * 100 \ _oSchemaBase.Tables.Count
			_EtatProgression = _table
			RaiseEvent RafraichirFenetreProgression()
			i += 1
			' The first table that fails to load makes the whole import return False at once. The
			' tables after it are not loaded.
			If Not InitDataTableCube_viaXMLen_Env_avecPrefixe(_table, p_Repertoire, p_Repertoire_Parent2, p_Repertoire_Parent1) Then Return False
		Next
		Return True
	End Function

	Public Function ExportXML_Donnees_Table(ByVal p_nom_table As String, _
	                                        ByVal p_nom_fichier As String) As Boolean
		f_Raz_indicateurs()
		Try
			' A successful export returns the data layer's own result directly. Only an exception
			' leads to the error path below.
			Return _oDataCube.ExportDataTableCube_versXML(p_nom_table, p_nom_fichier)
		Catch ex As Exception
			ExportXML_Donnees_Table = False
			' When the data layer message contains "pas de donnees pour la table", the raw message
			' is left out. Any other message is appended after the localized text.
			If _oDataCube.ErrorMsg.Contains("pas de donnees pour la table") Then
				_ErrorMsg = Loc.GetText(Asy.IdRes, "", "Probleme pour sauvegarde de la table ", New String() {p_nom_table}) & " : " & Loc.GetText(Asy.IdRes, "", "ErrorMsg.txt", New String() {})
			Else
				_ErrorMsg = Loc.GetText(Asy.IdRes, "", "Probleme pour sauvegarde de la table ", New String() {p_nom_table}) & " : " & Loc.GetText(Asy.IdRes, "", "ErrorMsg.txt", New String() {}) & " : " & _oDataCube.ErrorMsg
			End If
		End Try
	End Function
#End Region

	''' <summary>Convertit un style de la classe des cubes en style de la classe des tableaux de la listeUniverseConfig.xsd</summary>
	Public Overloads Shared Function Convert_CubeStyle_to_ListStyle( _
	ByVal p_Id_Style As eCubeStyleMesure, ByVal p_Decimales As Integer) As eSchemaStyleChampListe

		Dim oReturn As eSchemaStyleChampListe

		' p_Decimales matters only for Normal. Normal with 0 decimals maps to Numerique_4, and
		' Normal with 2 maps to NumeriqueDecimal_10.
		Select Case p_Id_Style
			Case eCubeStyleMesure.Entier
				oReturn = eSchemaStyleChampListe.NombreEntier_6
			Case eCubeStyleMesure.Monetaire
				oReturn = eSchemaStyleChampListe.Monetaire_8
			Case eCubeStyleMesure.Pourcentage
				oReturn = eSchemaStyleChampListe.Pourcentage_7
			Case eCubeStyleMesure.Normal
				If p_Decimales = 0 Then
					oReturn = eSchemaStyleChampListe.Numerique_4
				Else
					oReturn = eSchemaStyleChampListe.NumeriqueDecimal_10
				End If
			Case eCubeStyleMesure.Date
				oReturn = eSchemaStyleChampListe.Date_5
			Case eCubeStyleMesure.Texte
				oReturn = eSchemaStyleChampListe.Libre_9
			Case eCubeStyleMesure.Duree
				oReturn = eSchemaStyleChampListe.Duree_16
			Case eCubeStyleMesure.Heure
				oReturn = eSchemaStyleChampListe.Heure_13
			Case eCubeStyleMesure.Horodateur
				oReturn = eSchemaStyleChampListe.Horodateur_14
		End Select

		' A style not covered above leaves oReturn at its default of zero. Such a style therefore
		' falls back to Numerique_4.
		If oReturn = 0 Then oReturn = eSchemaStyleChampListe.Numerique_4

		Return oReturn

	End Function

	Public Shared Function Ajouter_Alias_Table_Principale(ByVal p_ColumnName As String) As String

		Return If(p_ColumnName.ToLower.StartsWith(""), "", "") & p_ColumnName
	End Function

End Class
