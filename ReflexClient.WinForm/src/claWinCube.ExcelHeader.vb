' Formats a cube's column-header cells in an exported spreadsheet, and sets number separators for
' an OpenOffice export. Option Strict Off lets the code work on the Object sheet through late
' binding. The header routine gets its cell ranges from helper methods and styles them from the
' header group's box.
Option Strict Off
Imports ReflexCube
Imports ReflexClient.Common

Partial Public Class claWinCube

#Region "variables"
    'Les variables suivantes servent à remonter la propriété vers la forme
    ' incontounable pour l'export vers excel, doivent etre saisies une fois que la forme est chargée

#End Region

#Region "methode"

#Region "message"

#End Region

    Private Sub f_Excel_Exporter_Entete_Colonne(ByRef p_ExcelSheet As Object, ByRef p_Controller As ClaExportController, ByVal p_Group As VSCubeHeaderGroup)
        Dim MsCube As VSCubeBox
        Dim strExcelCube As String
        Dim objExcelCubeBox As Object

        ' The level is raised before the zero-span exit, so an empty group still advances the
        ' controller's level count.
        p_Controller.NumLevel = p_Controller.NumLevel + 1

        If p_Group.Span = 0 Then Exit Sub

        _Phase_Tableur = "Formating Column Header Level " & p_Controller.NumLevel

        ' Saisie des libellés premier niveau
        strExcelCube = f_Excel_GetRangeText_ColumnHeader_Span_Droit_Bas(p_Controller, p_Group)


        objExcelCubeBox = p_ExcelSheet.range(strExcelCube)
        MsCube = p_Group.Box

        objExcelCubeBox.Interior.color = RGB(MsCube.BackColor.R, MsCube.BackColor.G, MsCube.BackColor.B)

        objExcelCubeBox.NumberFormat = "@"

        ' These are Excel constants: -4160 aligns text to the top, and edge 10 is the right edge,
        ' drawn as a thin continuous line.
        objExcelCubeBox.VerticalAlignment = -4160
        objExcelCubeBox.borders(10).linestyle = 1
        objExcelCubeBox.borders(10).weight = 2

        ' Saisie des libellés premier niveau

        strExcelCube = f_Excel_GetRangeText_ColumnHeader_Span_Droit(p_Controller, p_Group)


        objExcelCubeBox = p_ExcelSheet.range(strExcelCube)

        objExcelCubeBox.HorizontalAlignment = -4108
        ' Merging the spanned cells makes one centred label, and the right edge is redrawn only
        ' when the box shows its right side.
        objExcelCubeBox.Merge()
        If MsCube.BorderVisible.HasFlag(eCubeSide.eRight) Then
            objExcelCubeBox.Borders(10).linestyle = 1
            objExcelCubeBox.Borders(10).weight = 2
        End If

    End Sub
#Region "Parametrage"
#Region "Format"
    Private Sub f_OpenOffice_Initialiser_Format()
        Dim strLocale As String
        Dim oCulture As System.Globalization.CultureInfo
        _Nom_Tableur = "OpenOffice"
        strLocale = System.Globalization.CultureInfo.CurrentCulture.Name
        ' Passing False ignores user overrides, so the separators come from the culture's
        ' defaults.
        oCulture = New System.Globalization.CultureInfo(strLocale, False)
        _Export_PointDecimal = oCulture.NumberFormat.NumberDecimalSeparator
        _Export_SepMilliers = oCulture.NumberFormat.NumberGroupSeparator
    End Sub
#End Region
#End Region

#End Region

End Class
