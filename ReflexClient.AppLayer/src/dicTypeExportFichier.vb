' Builds the list of export file types offered for a given profile and tracks which one is
' selected. The constructor stores the profile flags. _InitDico then adds one claTypeExportFichier
' for each type the flags allow, going through the shadowing Add, which stamps each entry's Id
' with its key. The constructor then selects the first entry. The Select overloads look a type up
' by enum, by integer, or by extension and separator. Every failed lookup falls back to
' SelectFirstItem, so after construction SelectedItem is Nothing only if the profile enabled no
' type.
Imports System.ComponentModel
Imports System.Drawing

Public Class dicTypeExportFichier
    Inherits Dictionary(Of eTypeExportFichier, claTypeExportFichier)

    ''' <summary>
    ''' Flags combine by bits: Fichiers = 3 is FichierPlat or FichierXLSX, and ALL = 7 adds
    ''' TableurCOM but leaves out TransfertADO (8).
    ''' </summary>
    <Flags>
    Public Enum eProfilExportFichier As Short
        FichierPlat = 1
        FichierXLSX = 2
        Fichiers = 3
        TableurCOM = 4
        TransfertADO = 8

        ALL = 7
    End Enum

    ''' <summary>
    ''' Values after Aucun count up from 0, so Tableur = 0 and ADO_Entrepot = 6; Select(Integer)
    ''' relies on these numbers.
    ''' </summary>
    Public Enum eTypeExportFichier As Short
        Aucun = -1
        Tableur
        XLSX
        CSV_pointvirgule
        CSV_virgule
        TXT_tab
        ADO_Excel
        ADO_Entrepot
    End Enum

    Public Class claTypeExportFichier
        ''' <summary>
        ''' Defaults to Tableur (0) until the dictionary's Add overwrites it with the key.
        ''' </summary>
        Public Property Id As eTypeExportFichier
        Public Property Description As String = ""
        Public Property Image As Image = Nothing

        Public Property Extension As String = ""
        ''' <summary>
        ''' Compared exactly, case included, by Select(String, String); it stays empty for types
        ''' that have no separator.
        ''' </summary>
        Public Property Separator As String = ""

        ''' <summary>
        ''' Returns Nothing for an Id outside the enum's defined values.
        ''' </summary>
        Public Function GetName() As String
            Return [Enum].GetName(GetType(eTypeExportFichier), Id)
        End Function

        ''' <summary>Dossier des fichiers produits par l'application (journaux, exports) : un sous-dossier des données de l'utilisateur, créé au besoin.</summary>
        Public Shared Function ObtenirCheminDossierExportVS2015(ByVal p_SousDossier As String) As String
            Dim l_Dossier As String = System.IO.Path.Combine(CalreVo.Kernel.claXmlIniManager.Get_UserAppData_Path(), p_SousDossier)
            ' CreateDirectory does nothing when the folder already exists, so repeated calls still
            ' return the path.
            System.IO.Directory.CreateDirectory(l_Dossier)
            Return l_Dossier
        End Function

    End Class

    ''' <summary>
    ''' Read by _InitDico, so it must be set before the dictionary is filled.
    ''' </summary>
    Public Property Profil As eProfilExportFichier

    Public Property SelectedItem As claTypeExportFichier
    ''' <summary>
    ''' Order matters: Profil first, then filling, then selecting the first entry.
    ''' </summary>
    Public Sub New(p_oBag As ReflexClient.Common.claBag, p_Profil As eProfilExportFichier)
        Profil = p_Profil
        _InitDico(p_oBag)
        SelectFirstItem()
    End Sub

    ''' <summary>
    ''' Selects the key the dictionary enumerates first, then returns; on an empty dictionary the
    ''' loop body never runs and the selection is left unchanged. The key is cast to
    ''' eProfilExportFichier, which widens to Integer, so the call goes through Select(Integer) and
    ''' back to Select(eTypeExportFichier) with the same value.
    ''' </summary>
    Public Sub SelectFirstItem()
        For Each key In Keys
            [Select](CType(key, eProfilExportFichier))
            Return
        Next
    End Sub
    Public Sub [Select](p_TypeExportFichier As eTypeExportFichier)
        Try
            ' A missing key makes Item throw, and the catch falls back to the first entry.
            _SelectedItem = Item(p_TypeExportFichier)
        Catch
            SelectFirstItem()
        End Try
    End Sub

    Public Sub [Select](p_TypeExportFichier As Integer)
        Dim typeExportFichierEnum As eTypeExportFichier
        ' TryParse on a numeric string succeeds even for undefined values. Select(42) yields
        ' eTypeExportFichier 42, which misses in the dictionary and ends in the catch of the enum
        ' overload. Select(3) selects CSV_virgule when the profile includes FichierPlat.
        If [Enum].TryParse(CStr(p_TypeExportFichier), typeExportFichierEnum) Then
            [Select](typeExportFichierEnum)
        Else
            SelectFirstItem()
        End If
    End Sub

    Public Sub [Select](p_Extension As String, p_Separator As String)
        Dim typeExportFichier As eTypeExportFichier
        Dim found As Boolean = False

        ' Only the extension is lowered, so it matches case-insensitively while the separator must
        ' match exactly.
        p_Extension = p_Extension.ToLower

        ' If both CSV_pointvirgule and ADO_Entrepot are present, both match ("csv", ";"), and
        ' whichever is enumerated first is selected.
        For Each ttef In Values
            If ttef.Extension.ToLower <> p_Extension Then
                Continue For
            End If
            If ttef.Separator <> p_Separator Then
                Continue For
            End If

            typeExportFichier = ttef.Id
            found = True
            Exit For
        Next

        If found Then
            [Select](typeExportFichier)
            Return
        End If

        ' on n'a pas trouvé de type compatible
        SelectFirstItem()
    End Sub

    ''' <summary>
    ''' Shadows rather than overrides, so only calls made through dicTypeExportFichier reach this
    ''' and keep Id equal to the key; a duplicate key still throws from the base Add.
    ''' </summary>
    Public Shadows Sub Add(key As eTypeExportFichier, value As claTypeExportFichier)
        value.Id = key
        MyBase.Add(key, value)
    End Sub


    ''' <summary>
    ''' Each flag present in Profil adds its own types: FichierPlat adds three, TransfertADO two,
    ''' and the other flags one each.
    ''' </summary>
    Private Sub _InitDico(x As ReflexClient.Common.claBag)
        If (Profil.HasFlag(eProfilExportFichier.TableurCOM)) Then
            Add(eTypeExportFichier.Tableur, New claTypeExportFichier() With {
                        .Description = Loc.GetText(Asy.IdRes, claTranslationKey.FileSourceExport_TypeExportFichier_Tableur_xlsx, "", "")
                     })
        End If

        If (Profil.HasFlag(eProfilExportFichier.FichierXLSX)) Then
            Add(eTypeExportFichier.XLSX, New claTypeExportFichier() With {
                        .Description = Loc.GetText(Asy.IdRes, "", ""),
                        .Image = My.Resources.resAppImages.ExportFichier_Xlsx,
                        .Extension = ""
                    })
        End If

        If (Profil.HasFlag(eProfilExportFichier.FichierPlat)) Then
            Add(eTypeExportFichier.CSV_pointvirgule, New claTypeExportFichier() With {
                        .Description = Loc.GetText(Asy.IdRes, claTranslationKey.Reflex_Import_Format_CSV_Pointvirgule1, claTranslationKey.Reflex_Import_Format_CSV_Pointvirgule2),
                        .Image = My.Resources.resAppImages.ExportFichier_CsvPointVirgule,
                        .Extension = "csv",
                        .Separator = ";"
                    })

            Add(eTypeExportFichier.CSV_virgule, New claTypeExportFichier() With {
                        .Description = Loc.GetText(Asy.IdRes, claTranslationKey.Reflex_Import_Format_CSV_Virgule1, claTranslationKey.Reflex_Import_Format_CSV_Virgule2),
                        .Image = My.Resources.resAppImages.ExportFichier_CsvVirgule,
                        .Extension = "csv",
                        .Separator = ","
                    })

            Add(eTypeExportFichier.TXT_tab, New claTypeExportFichier() With {
                        .Description = Loc.GetText(Asy.IdRes, claTranslationKey.Reflex_Import_Format_TXT_Tabulation1, claTranslationKey.Reflex_Import_Format_TXT_Tabulation2),
                        .Image = My.Resources.resAppImages.ExportFichier_Txt,
                        .Extension = "txt",
                        .Separator = vbTab
                    })
        End If

        ' Transfert d'un tableau trop grand pour être affiché : dans un classeur ou dans l'entrepôt (fichier CSV)
        If (Profil.HasFlag(eProfilExportFichier.TransfertADO)) Then
            ' Reached only when TransfertADO is set explicitly, because ALL does not include it.
            Add(eTypeExportFichier.ADO_Excel, New claTypeExportFichier() With {
                        .Description = Loc.GetText(Asy.IdRes, "Reflex_Transfert_Tableur", "Transférer dans le tableur"),
                        .Image = My.Resources.resAppImages.ExportFichier_Xlsx,
                        .Extension = "xlsx"
                    })

            Add(eTypeExportFichier.ADO_Entrepot, New claTypeExportFichier() With {
                        .Description = Loc.GetText(Asy.IdRes, "Reflex_Transfert_Entrepot", "Transférer dans l'entrepôt de données"),
                        .Image = My.Resources.resAppImages.ExportFichier_CsvPointVirgule,
                        .Extension = "csv",
                        .Separator = ";"
                    })
        End If
    End Sub

End Class

''' <summary>Clés et textes de traduction des types de fichier d'export.</summary>
Public NotInheritable Class claTranslationKey
    ''' <summary>
    ''' Constants ending in 1 are passed to Loc.GetText as keys, and those ending in 2 are passed
    ''' alongside them as the matching text.
    ''' </summary>
    Public Const FileSourceExport_TypeExportFichier_Tableur_xlsx As String = "FileSourceExport_TypeExportFichier_Tableur_xlsx"
    Public Const Reflex_Import_Format_CSV_Pointvirgule1 As String = "Reflex_Import_Format_CSV_Pointvirgule"
    Public Const Reflex_Import_Format_CSV_Pointvirgule2 As String = "Fichier CSV (séparateur point-virgule)"
    Public Const Reflex_Import_Format_CSV_Virgule1 As String = "Reflex_Import_Format_CSV_Virgule"
    Public Const Reflex_Import_Format_CSV_Virgule2 As String = "Fichier CSV (séparateur virgule)"
    Public Const Reflex_Import_Format_TXT_Tabulation1 As String = "Reflex_Import_Format_TXT_Tabulation"
    Public Const Reflex_Import_Format_TXT_Tabulation2 As String = "Fichier texte (séparateur tabulation)"
End Class
