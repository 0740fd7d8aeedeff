Imports ClosedXML.Excel
Imports ReflexClient.Common

''' <summary>
''' Import d'un classeur Excel dans le magasin externe d'un cube. La première feuille porte en première ligne les
''' noms des champs : une date (colonne "date" ou axe temps du cube), les mesures du cube, et les catégories
''' (toute autre colonne). Chaque ligne suivante donne une ligne du magasin, avec une colonne de valeur par mesure.
''' </summary>
Public Class claAppMagasinCubeXLSX
    Inherits claAppMagasinCube

    ''' <summary>
    ''' Each importer starts with its own empty _dic_cptNew dictionary of string keys and integer
    ''' counts, created after the base constructor has run.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_AppExternal As claAppCubeExternal)
        MyBase.New(p_oBag, p_AppExternal)
        _dic_cptNew = New Dictionary(Of String, Integer)
    End Sub

    ''' <summary>
    ''' Any exception, whether from an unreadable file, an empty sheet, or a cell that cannot be
    ''' read as a date or number, ends in the Catch below: _ErrorMsg takes its message and the
    ''' function returns False. The indicators and the report are cleared first, so nothing from an
    ''' earlier import is left over.
    ''' </summary>
    Public Overrides Function Importer_Fichier_Source(ByVal p_filepath As String) As Boolean
        f_Raz_indicateurs()
        _Rapport_Import = ""
        Try
            Using wb As New XLWorkbook(p_filepath)
                Dim ws As IXLWorksheet = wb.Worksheet(1)
                _Job_Phase = System.IO.Path.GetFileName(p_filepath) & " - " & ws.Name
                Dim rg As IXLRange = ws.RangeUsed()
                ' Without this check, a sheet with no content would leave rg as Nothing, and
                ' reading rg.RangeAddress below would fail.
                If rg Is Nothing Then f_Generer_Exception(Loc.GetText(Asy.IdRes, "SourceSansDonnees", "La source {0} ne contient pas de données", ws.Name))
                ' The counts come from the address of the last used cell, not from the size of the
                ' range, so they always count from A1. For example, a used range C3:F10 gives
                ' Nb_Cols 6 and Nb_Lines 10, and columns 1-2 and rows 1-2 are still read.
                Dim Nb_Cols As Integer = rg.RangeAddress.LastAddress.ColumnNumber
                Dim Nb_Lines As Integer = rg.RangeAddress.LastAddress.RowNumber
                Dim Dates As New List(Of Integer), Mesures As New List(Of Integer), Categories As New List(Of Integer)
                ' In VB, Nb_Cols is the upper bound, so the array has Nb_Cols + 1 slots and can be
                ' indexed by the 1-based column number. Slot 0 stays unused.
                Dim Noms(Nb_Cols) As String

                For j As Integer = 1 To Nb_Cols
                    _Job_Adresse = ws.Cell(1, j).Address.ToStringRelative()
                    ' Header names are trimmed and lower-cased before the schema lookup, so "
                    ' Montant " is looked up as "montant". Cube field names therefore match only
                    ' in lower case.
                    Noms(j) = ws.Cell(1, j).GetString().Trim().ToLower()
                    Dim Champ As dsCubeSchema.dtCubeChampRow = _AppExternal.AppCube.dsCubeSchema.dtCubeChamp.FindByFieldName(Noms(j))
                    ' A column named "date" counts as a date even when the cube schema does not
                    ' know it. Any header the schema does not know, including a blank one, becomes
                    ' a category.
                    If Noms(j) = "date" OrElse (Champ IsNot Nothing AndAlso Champ.Cube_Axis = eCubeChampAxis.Temps) Then
                        f_Magasin_Schema_Ajouter_Date(Noms(j))
                        Dates.Add(j)
                    ElseIf Champ IsNot Nothing AndAlso Champ.Cube_Axis = eCubeChampAxis.Mesures Then
                        f_Magasin_Schema_Ajouter_Mesure(Noms(j))
                        Mesures.Add(j)
                    Else
                        f_Magasin_Schema_Ajouter_Categorie(Noms(j), "")
                        Categories.Add(j)
                    End If
                Next

                ' Row 1 holds the headers, so data starts at row 2. Blank rows inside the used
                ' range still produce a magasin row.
                For i As Integer = 2 To Nb_Lines
                    Dim Ligne As New claXMLCubeExternaldataRow
                    For Each j As Integer In Categories
                        _Job_Adresse = ws.Cell(i, j).Address.ToStringRelative()
                        f_Magasin_ROW_Ajouter_Categorie(Ligne, Noms(j), f_Generer_Code_automatique(Noms(j), ws.Cell(i, j).GetString()))
                    Next
                    ' Each measure gets its own column object, and every one of them repeats all
                    ' the date values of the row. With 2 date columns and 3 measures, a row gets 3
                    ' Colonnes, each holding 2 dates.
                    For Each m As Integer In Mesures
                        Dim Colonne As New claXMLCubeExternaldataColumn
                        For Each j As Integer In Dates
                            ' _Job_Adresse is set before each cell read so that, when GetDateTime
                            ' or GetDouble throws on text it cannot convert, the address of the
                            ' failing cell is the one recorded.
                            _Job_Adresse = ws.Cell(i, j).Address.ToStringRelative()
                            f_Magasin_COLUMN_Ajouter_Date(Colonne, Noms(j), ws.Cell(i, j).GetDateTime())
                        Next
                        _Job_Adresse = ws.Cell(i, m).Address.ToStringRelative()
                        f_Magasin_COLUMN_Definir_Mesure(Ligne, Colonne, Noms(m), ws.Cell(i, m).GetDouble())
                        Ligne.Colonnes.Add(Colonne)
                    Next
                    f_Magasin_Ajouter_ROW(Ligne)
                Next
                ' The count is the last used row minus the header, blank rows included. For
                ' example, a last used row of 101 reports 100.
                _Rapport_Import = Loc.GetText(Asy.IdRes, "NbLignesImportees", "Nombre de lignes importées") & " : " & CStr(Nb_Lines - 1)
            End Using
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
        Return True
    End Function

End Class
