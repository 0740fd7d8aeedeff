' Loads an Excel workbook with ClosedXML into the inherited dataset _ds_Source, filling one
' DataTable per worksheet whose name, after leading spaces are trimmed, does not start with
' "Schema". Importer_Fichier_Source resets state, opens the workbook and calls UpdateSources,
' which hands each kept sheet to Update_DataSource_SchemaInitialisation. That method loads the
' schema named after the sheet, sizes the used range, builds columns from row 1 and, when
' importing, reads rows 2 onward through Update_DataSource. Each cell goes through a Get*_FromWB
' reader chosen by the target column's DataType. The fields _wks, _Nb_Cols, _Nb_Lines and
' _Ligne_Courante carry the current sheet between these calls.
Imports ClosedXML.Excel

Imports ReflexClient.Common

Partial Public Class claAppSourceCubeXLSX
	Inherits claAppSourceCube

#Region "Constantes"

	Private Const SheetTypeName As String = "Excel"
	Private Const cst_XL_SchemaName As String = "Schema"
	Private Const cst_ReflexClientText As String = "Traitement des enregistrements"
	Private Const cst_PhaseTraitementEnrgts As String = "PhaseTraitementEnrgts"
	Private Const cst_TableSourceIgnorée As String = "Feuille {0} ignorée"
	Private Const cst_AucunFichierTrouvé As String = "Aucune feuille de données trouvée"
	Private Const cst_PhaseInitialisationLecture_Source As String = "Lecture de la feuille"
	Private Const cst_ChargeSchéma_Import_table As String = "Chargement du schéma de la table"
	Private Const cst_DéfinitionTypeDataColumn As String = "Définition des colonnes"
	Private Const cst_ValeurPlusLongueQueTailleChamp As String = "La valeur {0} dépasse la taille du champ ({1})"
	Private Const cst_RessouceSynchro_PasDeDateTime As String = "La valeur n'est pas une date"
	Private Const cst_RessouceSynchro_PasDeValeurConvertible As String = "La valeur n'est pas convertible"
	Private Const cst_TraveItemNonResolu As String = "Feuille {0}"
#End Region

#Region "Variables privees"

	''' <summary>
	''' Only lives during Importer_Fichier_Source and is disposed in its Finally block.
	''' </summary>
	Private wb As ClosedXML.Excel.XLWorkbook = Nothing
	Private _wks As IXLWorksheet = Nothing
	Private _Ligne_Courante As Integer
	Private _Nb_Cols As Integer
	Private _Nb_Lines As Integer
	''' <summary>
	''' Comma-separated names of the tables loaded so far, for example "Clients, Produits".
	''' </summary>
	Private _Tables_Source As String = ""

#End Region

#Region "Constructeurs"

	Public Sub New(p_oBag As claBag, p_AppBaseFichier As claAppBaseCubeFichier, p_Importer As Boolean)
		MyBase.New(p_oBag, p_AppBaseFichier, p_Importer)

	End Sub

	''' <summary>
	''' Charger les feuilles du classeur dans ds_Source (une table du cube par feuille)
	''' </summary>
	Public Overrides Function Importer_Fichier_Source(p_filepath As String) As Boolean
		' Indicators, file name, dataset and table list are reset so nothing from a previous
		' import is mixed in.
		f_Raz_indicateurs()
		_NomFichier = System.IO.Path.GetFileName(p_filepath)
		_ds_Source.Clear()
		_Tables_Source = ""
		Try
			' Any exception raised while opening or reading ends the import with False and its
			' message in _ErrorMsg. Tables filled before the failure stay in _ds_Source.
			wb = New XLWorkbook(p_filepath)
			UpdateSources()
		Catch ex As Exception
			_ErrorMsg = ex.Message
			Return False
		Finally
			' The workbook is released on both success and failure, and _wks is cleared because it
			' belongs to the disposed workbook.
			If wb IsNot Nothing Then wb.Dispose()
			wb = Nothing
			_wks = Nothing
		End Try
		Return True
	End Function
#End Region

#Region "Methodes privees"

	Private Sub UpdateSources()
		Dim ws As IXLWorksheet
		Dim NbFeuilles As Integer = 0

		Update_Job(Loc.GetText(Asy.IdRes, cst_PhaseTraitementEnrgts, cst_ReflexClientText), 0)

		For Each ws In wb.Worksheets
			' The test is case-sensitive, so " Schema2" is skipped and logged but "schema2" is
			' imported as data.
			If Not ws.Name.TrimStart().StartsWith(cst_XL_SchemaName) Then
				'On dimensionne d'abord le _oSchemaTable
				Update_DataSource_SchemaInitialisation(ws)
				NbFeuilles += 1
			Else
				Call _AppBaseFichier.Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, cst_TableSourceIgnorée, cst_TableSourceIgnorée, ws.Name), 0)
			End If
		Next

		' Only imported sheets are counted, so a workbook holding nothing but Schema sheets ends
		' here.
		If NbFeuilles = 0 Then Call f_Generer_Exception(Loc.GetText(Asy.IdRes, cst_AucunFichierTrouvé, cst_AucunFichierTrouvé))

	End Sub

	Private Sub Update_DataSource_SchemaInitialisation(ByRef ws As IXLWorksheet)
		Dim rg As IXLRange = Nothing
		Dim i As Integer

		' _wks must be set first, because Update_Job_Adresse and every Get*_FromWB reader work on
		' it.
		_wks = ws
		' Cleared so a schema from the previous sheet cannot be reused if loading this sheet's
		' schema finds nothing.
		_oSchemaTable = Nothing

		_dic_columns = New Dictionary(Of Integer, String)

		Update_Job_Adresse(0, 0)

		Update_Job(Loc.GetText(Asy.IdRes, cst_PhaseInitialisationLecture_Source, cst_PhaseInitialisationLecture_Source) & " " & ws.Name, 0)

		'On va lire le schéma de la table ciblée:
		fa_Charger_Schema_Table(ws.Name)

		If _oSchemaTable Is Nothing Then
			Call f_Generer_Exception(Loc.GetText(Asy.IdRes, "AucuneDefinitionTableSource", "Aucune définition de table source n'a été trouvée"))
		End If

		Update_Job(Loc.GetText(Asy.IdRes, cst_ChargeSchéma_Import_table, cst_ChargeSchéma_Import_table) & " : " & _oSchemaTable.Nom_Table, 1)

		If Not String.IsNullOrEmpty(_Tables_Source) Then
			_Tables_Source &= ", "
		End If
		_Tables_Source &= _oSchemaTable.Nom_Table

		'Dimensions de la plage utilisée de la feuille
		rg = _wks.RangeUsed()
		_Nb_Cols = rg.RangeAddress.LastAddress.ColumnNumber
		_Nb_Lines = rg.RangeAddress.LastAddress.RowNumber

		' A single column, or a header row with no data rows, is rejected.
		If _Nb_Cols = 1 OrElse _Nb_Lines = 1 Then
			Call f_Generer_Exception(Loc.GetText(Asy.IdRes, "SourceSansDonnees", "La source {0} ne contient pas de données", SheetTypeName))
		End If

		' Sheets that map to the same table name share one DataTable, and their rows are appended
		' to it.
		If Not _ds_Source.Tables.Contains(_oSchemaTable.Nom_Table) Then
			Call fa_Add_Datatable_FromSchema(_ds_Source, _oSchemaTable.Nom_Table)
		End If

		_dt_Source = _ds_Source.Tables(_oSchemaTable.Nom_Table)

		Update_Job(Loc.GetText(Asy.IdRes, cst_DéfinitionTypeDataColumn, cst_DéfinitionTypeDataColumn), 1)

		' Columns must be defined from the header row before any data row is read.
		Initialiser_DataTable_Source()

		If _flag_Importer Then
			Update_Job(Loc.GetText(Asy.IdRes, cst_PhaseTraitementEnrgts, cst_ReflexClientText), 1)

			'La première ligne contient les en-têtes de colonnes
			For i = 2 To _Nb_Lines
				Update_DataSource(i)
			Next

			' The logged count is _Nb_Lines - 1, for example 9 for 10 rows. Blank rows inside the
			' used range are counted too.
			Call _AppBaseFichier.Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, "NbLignesImportees", "Nombre de lignes importées") & " : " & CStr(_Nb_Lines - 1), 1)
		End If

	End Sub

	'La première ligne de la feuille contient les noms des colonnes de la table
	Private Sub Initialiser_DataTable_Source()
		Dim j As Integer

		For j = 1 To _Nb_Cols
			Update_Job_Adresse(1, j)
			' Header names are lowercased. Update_DataSource later looks up each index j in
			' _dic_columns, so every index from 1 to _Nb_Cols must end up there or Dictionary.Item
			' throws. A maxlength of 0 turns off the length check for headers.
			fa_Ajouter_Colonne(j, GetString_FromWB(1, j, 0).ToLower())
		Next

		Update_Job_Adresse(0, 0)
		fa_Controler_Colonnes()
	End Sub

	'Lecture d'une ligne de la feuille en cours et ajout de l'enregistrement correspondant
	Private Sub Update_DataSource(ByVal Row As Integer)

		Dim dc As DataColumn
		Dim dr As DataRow
		Dim NbCols As Integer
		Dim j As Integer
		Dim [cType] As String

		_Ligne_Courante = Row

		Update_Job_Adresse(Row, 0)

		'Créer une nouvelle ligne
		dr = fa_Initialiser_New_Datarow()

		NbCols = _Nb_Cols

		'On va exploiter le schéma
		For j = 1 To NbCols

			Update_Job_Adresse(_Ligne_Courante, j)

			'on repere le type de la colonne cible
			dc = _dt_Source.Columns(_dic_columns.Item(j))
			' The reader is chosen by full type name. Any type not listed, such as Double or
			' Int64, falls through to GetDecimal_FromWB.
			[cType] = dc.DataType.ToString()

			Select Case [cType]
				Case "System.String"
					dr.Item(dc) = GetString_FromWB(_Ligne_Courante, j, dc.MaxLength)
				Case "System.DateTime"
					dr.Item(dc) = GetDateTime_FromWB(_Ligne_Courante, j)
				Case "System.Boolean"
					dr.Item(dc) = GetBoolean_FromWB(_Ligne_Courante, j)
				Case "System.Byte", "System.Int16", "System.Int32"
					dr.Item(dc) = GetInteger_FromWB(_Ligne_Courante, j, dc.DataType.ToString())
				Case Else
					dr.Item(dc) = GetDecimal_FromWB(_Ligne_Courante, j)
			End Select

		Next

		Update_Job_Adresse(_Ligne_Courante, 0)

		Call fa_Ajouter_Enregistrement(dr, True)

	End Sub

	Private Sub Update_Job(ByVal JobName As String, Optional ByVal Decalage As Integer = 0)
		_Job_Phase = JobName
		_AppBaseFichier.Ecrire_Info_Journal_Parse(JobName, Decalage)
	End Sub

	''' <summary>Ajout d'une information à la cellule définie par les paramètres Row et Col dans la variable d'avancement de lecture (_job_Adresse, affichable dans le Log d'import du bloc d'info client)</summary>
	''' <param name="Row">Ligne</param>
	''' <param name="Col">Colonne</param>
	Private Sub Update_Job_Adresse(ByVal Row As Integer, ByVal Col As Integer)
		' The address reads like "Feuille X - cellule B3", "Feuille X - ligne 4" or "Feuille X -
		' colonne C". Row 0 with a column gives the column letter, and (0, 0) gives only the sheet
		' name.
		_Job_Adresse = ""

		Dim range As IXLWorksheet = _wks

		If Not range Is Nothing Then

			_Job_Adresse = Loc.GetText(Asy.IdRes, cst_TraveItemNonResolu, cst_TraveItemNonResolu, _wks.Name)

			If Row > 0 OrElse Col > 0 Then
				' A failure while formatting the position is swallowed, so only the sheet-name
				' part of the address is kept.
				Try
					If Row < 1 Then
						_Job_Adresse &= " - " & Loc.GetText(Asy.IdRes, "AdresseColonne", "colonne {0}", _wks.Column(Col).ColumnLetter())
					ElseIf Col < 1 Then
						_Job_Adresse &= " - " & Loc.GetText(Asy.IdRes, "AdresseLigne", "ligne {0}", CStr(Row))
					Else
						_Job_Adresse &= " - " & Loc.GetText(Asy.IdRes, "AdresseCellule", "cellule {0}", _wks.Cell(Row, Col).Address.ToStringRelative())
					End If
				Catch ex As Exception
				End Try
			End If
		End If

	End Sub

#Region "Manipulate datas for source files (per index)"

	''' <summary>
	''' A failed read and a whitespace-only value both become an empty string. The length limit
	''' applies only when maxlength &gt; 0: with a maxlength of 5, "abcdef" raises the error.
	''' </summary>
	Private Function GetString_FromWB(ByVal _Row As Integer, ByVal _Col As Integer, ByVal maxlength As Integer) As String
		Dim s As String = Nothing
		Try
			s = _wks.Cell(_Row, _Col).GetString()
		Catch ex As Exception
			s = String.Empty
		End Try

		If String.IsNullOrWhiteSpace(s) Then
			s = String.Empty
		End If

		If s.Length > maxlength AndAlso maxlength > 0 Then Call f_Generer_Exception(Loc.GetText(Asy.IdRes, cst_ValeurPlusLongueQueTailleChamp, cst_ValeurPlusLongueQueTailleChamp, s, CStr(maxlength)))

		Return s

	End Function

	''' <summary>
	''' Any read failure, such as text that is not a boolean, gives False with no error.
	''' </summary>
	Private Function GetBoolean_FromWB(ByVal _Row As Integer, ByVal _Col As Integer) As Boolean
		Dim value As Boolean

		Try
			value = _wks.Cell(_Row, _Col).GetBoolean()
		Catch ex As Exception
			value = False
		End Try

		Return value
	End Function

	''' <summary>
	''' A cell that ClosedXML cannot read as a date raises the localized error with the library
	''' message appended.
	''' </summary>
	Private Function GetDateTime_FromWB(ByVal _Row As Integer, ByVal _Col As Integer) As Date
		Dim value As Date

		Try
			value = _wks.Cell(_Row, _Col).GetDateTime()
		Catch ex As Exception
			Call f_Generer_Exception(Loc.GetText(Asy.IdRes, cst_RessouceSynchro_PasDeDateTime, cst_RessouceSynchro_PasDeDateTime) & " : " & ex.Message)
		End Try

		Return value

	End Function

	''' <summary>
	''' The cell is read as a Double first. If that fails, a blank cell becomes 0 and any other text
	''' is reported as not convertible.
	''' </summary>
	Private Function GetInteger_FromWB(ByVal _Row As Integer, ByVal _Col As Integer, ByVal [ctype] As String) As Integer
		Dim d As Double
		Dim s As String = Nothing

		Try
			d = _wks.Cell(_Row, _Col).GetDouble()
		Catch ex As Exception

			'cas "spécial" pour les colonnes <=> champs de type "Entier" et qui contiennent du texte :
			'une cellule vide est ramenée à zéro
			Try
				s = _wks.Cell(_Row, _Col).GetString()
			Catch ex2 As Exception
				Call f_Generer_Exception(Loc.GetText(Asy.IdRes, cst_RessouceSynchro_PasDeValeurConvertible, cst_RessouceSynchro_PasDeValeurConvertible) & " : " & ex.Message)
				Return 0
			End Try

			If String.IsNullOrWhiteSpace(s) Then
				d = 0
			Else
				Call f_Generer_Exception(Loc.GetText(Asy.IdRes, cst_RessouceSynchro_PasDeValeurConvertible, cst_RessouceSynchro_PasDeValeurConvertible) & " : " & s & " : " & ex.Message)
				Return 0
			End If
		End Try

		Dim result As Integer

		'Conversion selon le type cible
		Try
			' Convert rounds halves to even, so 2.5 gives 2 and 3.5 gives 4. A value out of range,
			' such as 300 for Byte, throws OverflowException and is reported.
			Select Case [ctype]
				Case "System.Byte"
					result = Convert.ToByte(d)
				Case "System.Int16"
					result = Convert.ToInt16(d)
				Case Else
					result = Convert.ToInt32(d)
			End Select

		Catch ex As Exception
			Call f_Generer_Exception(Loc.GetText(Asy.IdRes, cst_RessouceSynchro_PasDeValeurConvertible, cst_RessouceSynchro_PasDeValeurConvertible) & " : " & ex.Message)
			Return 0
		End Try

		Return result

	End Function

	''' <summary>
	''' Applies the same blank-to-zero rule as GetInteger_FromWB, then converts the Double to
	''' Decimal.
	''' </summary>
	Private Function GetDecimal_FromWB(ByVal _Row As Integer, ByVal _Col As Integer) As Decimal
		Dim d As Double
		Dim s As String = Nothing

		Try
			d = _wks.Cell(_Row, _Col).GetDouble()
		Catch ex As Exception

			'cas "spécial" pour les colonnes numériques qui contiennent du texte :
			'une cellule vide est ramenée à zéro
			Try
				s = _wks.Cell(_Row, _Col).GetString()
			Catch ex2 As Exception
				Call f_Generer_Exception(Loc.GetText(Asy.IdRes, cst_RessouceSynchro_PasDeValeurConvertible, cst_RessouceSynchro_PasDeValeurConvertible) & " : " & ex.Message)
				Return 0
			End Try

			If String.IsNullOrWhiteSpace(s) Then
				d = 0
			Else
				Call f_Generer_Exception(Loc.GetText(Asy.IdRes, cst_RessouceSynchro_PasDeValeurConvertible, cst_RessouceSynchro_PasDeValeurConvertible) & " : " & s & " : " & ex.Message)
				Return 0
			End If
		End Try

		Dim result As Decimal

		'Conversion vers le type cible
		Try
			' CDec throws on values beyond Decimal's range, such as 1E30, and on NaN. These are
			' reported as not convertible.
			result = CDec(d)
		Catch ex As Exception
			Call f_Generer_Exception(Loc.GetText(Asy.IdRes, cst_RessouceSynchro_PasDeValeurConvertible, cst_RessouceSynchro_PasDeValeurConvertible) & " : " & ex.Message)
			Return 0
		End Try

		Return result

	End Function

#End Region

#End Region

End Class
