Imports System.Text.RegularExpressions
Imports ReflexClient.Common
Imports ReflexClient.BusinessLayer

Public Class claAppMagasinCube
    Inherits claAppRoot

    ''' <summary>
    ''' Supplies the cube schema lookups (AppCube) and the parse journal. The datamart being built
    ''' is taken from it in the constructor.
    ''' </summary>
    Protected _AppExternal As claAppCubeExternal
    Protected _oDatamart_XML As claXMLCubeExternaldata
    ''' <summary>
    ''' _Job_Phase and _Job_Adresse prefix every message thrown by f_Generer_Exception. The address
    ''' part appears only when it is not blank.
    ''' </summary>
    Protected _Job_Phase As String = ""
    Protected _Job_Adresse As String = ""
    ''' <summary>
    ''' Exposed read-only through Rapport_Import.
    ''' </summary>
    Protected _Rapport_Import As String = ""

    ''' <summary>
    ''' One counter per field name for f_Generer_Code_automatique. It must refer to a dictionary
    ''' before that method sees the value "new", since this constructor does not create it.
    ''' </summary>
    Protected _dic_cptNew As Dictionary(Of String, Integer)

    Protected _RegexTypeLigne As Regex
    Protected _RegexArgs As Regex
    Protected _RegexCode1 As Regex
    Protected _RegexCode2 As Regex
    Protected _RegexValue1 As Regex
    Protected _RegexValue2 As Regex
    Protected _RegexDate As Regex

    Public Sub New(ByVal p_oBag As claBag, ByVal p_AppExternal As claAppCubeExternal)
        MyBase.New(p_oBag)
        _AppExternal = p_AppExternal
        _oDatamart_XML = p_AppExternal.Datamart_XML

        _RegexTypeLigne = New Regex("")
        _RegexArgs = New Regex("")
        _RegexCode1 = New Regex("")
        _RegexCode2 = New Regex("")

        Dim myPatternSep As String = ""
        Dim myPatternA As String = ""
        Dim myPatternB As String = ""
        Dim myPatternC As String = myPatternA
        Dim myPatternD As String = myPatternB
        Dim myPatternE As String = "" & myPatternA & myPatternB & ""
        Dim myPatternF As String = "" & myPatternA & myPatternB & ""

        _RegexValue1 = New Regex("" & myPatternC & "" & myPatternE & "" & myPatternD & myPatternSep & "" & myPatternF & "")
        _RegexValue2 = New Regex("" & myPatternF & "" & myPatternSep & myPatternC & "" & myPatternE & "" & myPatternD & "")
        _RegexDate = New Regex("")
    End Sub

    Public ReadOnly Property Rapport_Import() As String
        Get
            Return _Rapport_Import
        End Get
    End Property


    ''' <summary>
    ''' Returns False here. Derived classes override it to read a source file and fill the datamart
    ''' through the protected methods below.
    ''' </summary>
    Public Overridable Function Importer_Fichier_Source(ByVal p_filepath As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Both names are lowercased first, so schema checks ignore case, and a category already in the
    ''' schema is left untouched.
    ''' </summary>
    Protected Sub f_Magasin_Schema_Ajouter_Categorie(ByVal p_FieldName As String, ByVal p_DisplayFieldName As String)

        Dim myField As String = p_FieldName.ToLower
        p_FieldName = myField
        Dim myValue As String = p_DisplayFieldName.ToLower
        p_DisplayFieldName = myValue

        If _oDatamart_XML.Schema.ContainsCategorie(p_FieldName) Then
            Exit Sub
        End If

        Dim myCubeChamp = _AppExternal.AppCube.dsCubeSchema.dtCubeChamp.FindAxis_ByFieldName(p_FieldName)

        ' The field is not a known axis. A supplied display name is then an error; otherwise the
        ' field name is retried as a display name, and the field is registered with the axis names
        ' written to the journal.
        If myCubeChamp Is Nothing Then

            If Not String.IsNullOrEmpty(p_DisplayFieldName) Then
                f_Generer_Exception(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_InputFile_AxisNotFound, "", p_FieldName))
            End If

            myCubeChamp = _AppExternal.AppCube.dsCubeSchema.dtCubeChamp.FindAxis_ByDisplayFieldName(p_FieldName)

            If myCubeChamp Is Nothing Then
                f_Generer_Exception(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_InputFile_AxisNotFound, "", p_FieldName))
            End If

            'Auto generate code
            _oDatamart_XML.Schema.AddCategorie(p_FieldName)

            ' Reached only when an axis was found, because f_Generer_Exception always throws.
            _AppExternal.Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_JournalType_OK_AutoAjout_Categorie, "", myCubeChamp.FieldName, myCubeChamp.Cube_DisplayFieldName), 3)

            Exit Sub

        Else

            _oDatamart_XML.Schema.AddCategorie(p_FieldName)

            _AppExternal.Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_JournalType_OK_Ajout_Categorie, "", p_FieldName), 3)

            ' A known axis with a blank display name stops here. A non-blank one must equal the
            ' axis's stored display name exactly, compared against the lowercased input.
            If String.IsNullOrWhiteSpace(p_DisplayFieldName) Then
                Exit Sub
            ElseIf p_DisplayFieldName <> myCubeChamp.Cube_DisplayFieldName Then
                f_Generer_Exception(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_InputFile_FieldNameAlreadyRegisteredWithAnotherValue, "", p_FieldName, p_DisplayFieldName, myCubeChamp.Cube_DisplayFieldName))
            End If

        End If

        ' Reached only when the display name matched the axis. It is then registered as a category
        ' as well, once.
        If _oDatamart_XML.Schema.ContainsCategorie(p_DisplayFieldName) Then
            Exit Sub
        Else
            _oDatamart_XML.Schema.AddCategorie(p_DisplayFieldName)
        End If

        _AppExternal.Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_JournalType_OK_AutoAjout_Categorie, "", p_FieldName, p_DisplayFieldName), 3)

    End Sub

    ''' <summary>
    ''' A measure is accepted only if its lowercased name is a cube field on the Mesures axis with a
    ''' blank Cube_SQLSelect. Each failure throws before anything is added.
    ''' </summary>
    Protected Sub f_Magasin_Schema_Ajouter_Mesure(ByVal p_FieldName As String)

        Dim myFieldName As String = p_FieldName.ToLower
        p_FieldName = myFieldName

        If _oDatamart_XML.Schema.ContainsMeasure(p_FieldName) Then
            Exit Sub
        End If

        Dim myCubeChamp = _AppExternal.AppCube.dsCubeSchema.dtCubeChamp.FindByFieldName(p_FieldName)

        If myCubeChamp Is Nothing OrElse myCubeChamp.Cube_Axis <> eCubeChampAxis.Mesures Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_InputFile_MeasureNotFound, "", p_FieldName))
        End If

        If Not String.IsNullOrWhiteSpace(myCubeChamp.Cube_SQLSelect) Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_InputFile_MeasureIsNotSQLComputed, "", p_FieldName))
        End If

        _oDatamart_XML.Schema.AddMeasure(p_FieldName)

        _AppExternal.Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_JournalType_OK_Ajout_Mesure, "", p_FieldName), 3)

    End Sub

    Protected Sub f_Magasin_Schema_Ajouter_Date(ByVal p_FieldName As String)

        Dim myFieldName As String = p_FieldName.ToLower
        p_FieldName = myFieldName

        If _oDatamart_XML.Schema.ContainsDate(p_FieldName) Then
            Exit Sub
        End If

        ' The name "date" is accepted without a lookup. Any other date field must be a cube field
        ' on the Temps axis.
        If p_FieldName = "date" Then
            'OK 
        Else
            Dim myCubeChamp = _AppExternal.AppCube.dsCubeSchema.dtCubeChamp.FindByFieldName(p_FieldName)

            If myCubeChamp Is Nothing OrElse myCubeChamp.Cube_Axis <> eCubeChampAxis.Temps Then
                f_Generer_Exception(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_InputFile_DateNotFound, "", p_FieldName))
            End If
        End If

        _oDatamart_XML.Schema.AddDate(p_FieldName)

        _AppExternal.Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_JournalType_OK_Ajout_Dates, "", p_FieldName), 3)

    End Sub

    ''' <summary>
    ''' Checks run before the row is added: at least one category, at least one column, and for each
    ''' column at least one date and a measure name. A row that fails never reaches Lignes.
    ''' </summary>
    Protected Sub f_Magasin_Ajouter_ROW(ByVal p_Row_XML As claXMLCubeExternaldataRow)
        'vérifier ligne

        If p_Row_XML.Categories.Count = 0 Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, eResourcesMsgText.ErrorInternal_ImportCube_InputFile_RowNotContainsCat, ""))
        End If

        If p_Row_XML.Colonnes.Count = 0 Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_InputFile_RowDoesNotContainColumn, ""))
        End If

        For Each myColumn In p_Row_XML.Colonnes

            If myColumn.Dates.Count = 0 Then
                f_Generer_Exception(Loc.GetText(Asy.IdRes, eResourcesMsgText.ErrorInternal_ImportCube_InputFile_ColumnNotContainsDates, ""))
            End If

            If String.IsNullOrEmpty(myColumn.Mesure.FieldName) Then
                f_Generer_Exception("Mesure manquante!")
            End If
        Next

        _oDatamart_XML.Lignes.Add(p_Row_XML)

        _AppExternal.Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, eResourcesMsgText.ImportCube_JournalType_OK_Ajout_Ligne, ""), 3)
    End Sub

    Protected Sub f_Magasin_ROW_Ajouter_Categorie(ByVal p_Row_XML As claXMLCubeExternaldataRow, ByVal p_FieldName As String, ByVal p_Value As String)

        Dim myCat As New claXMLCubeExternaldataRowCat

        Dim myFieldName As String = p_FieldName.ToLower
        p_FieldName = myFieldName

        If _oDatamart_XML.Schema.ContainsCategorie(p_FieldName) = False Then
            f_Generer_Exception("Catégorie non déclarée dans le schéma: " & p_FieldName & ".")
        End If

        ' The value goes into the category entry the row already holds for that lowercased name.
        ' Declaring the category in the schema is required first.
        p_Row_XML.FindCategorie(p_FieldName).Code = p_Value

    End Sub

    Protected Sub f_Magasin_COLUMN_Ajouter_Date(ByVal p_Column_XML As claXMLCubeExternaldataColumn, ByVal p_FieldName As String, ByVal p_Value As Date)

        Dim myDate As New claXMLCubeExternaldataColumnDate

        Dim myFieldName As String = p_FieldName.ToLower
        p_FieldName = myFieldName

        If _oDatamart_XML.Schema.ContainsDate(p_FieldName) = False Then
            f_Generer_Exception("Date manquante dans le schéma: " & p_FieldName & ".")
        End If

        ' As with categories, the date must be in the schema and is written into the column's
        ' existing entry found by lowercased name.
        p_Column_XML.FindDate(p_FieldName).Value = p_Value

    End Sub

    Protected Sub f_Magasin_COLUMN_Definir_Mesure(ByVal p_Row_XML As claXMLCubeExternaldataRow, ByVal p_Column_XML As claXMLCubeExternaldataColumn, ByVal p_FieldName As String, ByVal p_Value As Double)

        Dim myFieldName As String = p_FieldName.ToLower
        p_FieldName = myFieldName

        If _oDatamart_XML.Schema.ContainsMeasure(p_FieldName) = False Then
            f_Generer_Exception("Mesure manquante dans le schéma: " & p_FieldName & ".")
        End If

        ' The measure name is stored lowercased, matching how it was checked against the schema.
        p_Column_XML.Mesure.FieldName = p_FieldName

        p_Column_XML.Mesure.Value = p_Value

    End Sub

    Protected Function f_Generer_Code_automatique(ByVal p_FieldName As String, ByVal p_Value As String) As String

        ' Only "new", trimmed and in any case, is replaced; other values come back unchanged and
        ' untrimmed. Counters are keyed by p_FieldName as given, so "Client" and "client" count
        ' separately.
        If p_Value.Trim.ToLower = "new" Then
            'Redefinir la valeur du code par numero de sequence

            If _dic_cptNew.ContainsKey(p_FieldName) = False Then
                _dic_cptNew.Add(p_FieldName, 0)
            End If

            _dic_cptNew(p_FieldName) += 1

            ' The counter is padded to twelve digits. Example: the third "New" for one field gives
            ' "NEW-000000000003".
            p_Value = "NEW-" & _dic_cptNew(p_FieldName).ToString("000000000000")

        End If

        Return p_Value

    End Function


    ''' <summary>
    ''' Always throws, so code after a failed check is never reached. Example: phase "Lecture" with
    ''' address "L4" gives "Lecture @ L4 : " followed by the message.
    ''' </summary>
    Protected Sub f_Generer_Exception(ByVal p_Msg As String)
        If String.IsNullOrWhiteSpace(_Job_Adresse) Then
            Throw New Exception(_Job_Phase & " : " & p_Msg)
        Else
            Throw New Exception(_Job_Phase & " @ " & _Job_Adresse & " : " & p_Msg)
        End If
    End Sub

End Class
