' Exports the cube's report into a new, hidden OpenOffice Calc spreadsheet through the UNO
' automation bridge, while a wait window on its own thread shows progress and can ask for a stop.
' The cube first turns its report into a two-dimensional string grid, and
' f_Export_Creer_Controller derives the sheet layout from it (first and last data rows and
' columns, header level counts). That layout is shared state in OpenOffice_Export_Controle, which
' is updated before each call to f_OpenOffice_Exporter_Entete_Colonne. The sheet is then built in
' phases: borders, headers, colours, number formats, cell contents, grid and titles. Between
' phases a requested stop sets fin, and the Finally block then discards the document and releases
' the COM references.
Imports System.Threading

Imports ReflexCube

Imports Kernel=CalreVo.Kernel

Partial Public Class claWinCube

  ''' <summary>
  ''' Runs on the caller's thread and drives the wait window only through Invoke. The four early
  ''' exits before the main Try (empty table, too many columns, stop requested, launch failure)
  ''' restore the cursor or close the window themselves, because the Finally below does not cover
  ''' them.
  ''' </summary>
  Private Sub f_OpenOffice_Exporter()

    ' The UNO objects are late-bound Object references so their calls resolve at run time. They
    ' are declared outside the Try so the Finally can release whichever ones were actually
    ' obtained.
    Dim oServiceManager As Object = Nothing
    Dim oDesktop As Object = Nothing
    Dim oDocument As Object = Nothing
    Dim oSheet As Object = Nothing
    Dim oColumns As Object = Nothing
    Dim aArgs() As Object = Nothing
    Dim oCellRange As Object = Nothing
    Dim oCell As Object = Nothing

    Dim mess As String
    Dim idx_item As Integer = 0
    Dim idx_lev As Integer = 0
    Dim idx As Integer
    Dim idx_lig As Integer = 0
    Dim idx_col As Integer = 0
    Dim contenu As String = ""
    Dim taille_span As Integer = 1
    Dim color_choix(,) As System.Drawing.Color
    Dim style_choix As String
    Dim taille_style As VSCubeStyle
    Dim pourcentage As Integer
    ' Only while this is True does a stopped export terminate the whole desktop instead of just
    ' closing the document.
    Dim new_fenetre_excel As Boolean = False
    ' Set when the user asks to stop. In the Finally it causes the document to be closed without
    ' saving instead of being shown.
    Dim fin As Boolean = False
    ' The controller's column count is checked against this limit before any spreadsheet program
    ' is started.
    Dim nb_col_max As Integer = 256
    Dim OpenOffice_Export_Controle As ClaExportController
    Dim OO_Params As New ClaExportooStyle
    Dim Collection As String(,)

    ' With no report rows there is nothing to export, so the method returns before the wait cursor
    ' or the wait thread are started.
    If _oCube.ReportTable.Rows.Count = 0 Then Exit Sub

    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

    ' Slot 0 is an auto-reset handle and WaitAny blocks until the wait-window thread signals it.
    ' The calls on _frmAttente below rely on this wait having returned.
    _frmCube._EventHandle(0) = New EventWaitHandle(False, EventResetMode.AutoReset)
    Dim FenAttente As New Thread(New ParameterizedThreadStart(AddressOf _frmCube.Cube_Thread_Fenetre_Attente))
    FenAttente.Start(_oLocal.GetText(Asy.IdRes, "_#0793", "Export %1 du cube", _Nom_Tableur))
    WaitHandle.WaitAny(_frmCube._EventHandle)

    ' The grid is indexed (row, column): its first nb_levels_col rows hold column header text, its
    ' first nb_levels_row columns hold row header text, and the rest holds data values.
    Collection = _oCube.Exporter_OpenOffice()

    _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0955", "Analyse du modèle"), 35)
    OpenOffice_Export_Controle = f_Export_Creer_Controller(Collection)

    ' For example, 300 columns exceeds the limit of 256; the message shows both numbers and the
    ' method returns before Calc is launched.
    If OpenOffice_Export_Controle.nb_col_tab_cube > nb_col_max Then
      _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
      mess = _oLocal.GetText(Asy.IdRes, "_#0552", "Export du modèle")
      MsgBox(_oLocal.GetText(Asy.IdRes, "_#0553", "Le nombre de colonnes (%1) est trop grand pour une feuille %2 (limitée à %3)", OpenOffice_Export_Controle.nb_col_tab_cube, _Nom_Tableur, nb_col_max), MsgBoxStyle.Critical, mess)
      Exit Sub
    End If

    ' No spreadsheet exists yet, so a stop here only needs the wait window closed.
    If _frmAttente.ArretDemande Then
      _frmCube.Formulaire_Fermer_Fenetre_Attente()
      Exit Sub
    End If

    _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0956", "Ouverture du programme %1", _Nom_Tableur), 40)

    ' Lancement du composant
    Try
      ' _Phase_Tableur holds the last step started and is updated before each step throughout the
      ' export.
      _Phase_Tableur = "Start Application"
      ' If the service manager cannot be created, the Catch reports it and returns; no COM object
      ' needs releasing at this point.
      oServiceManager = CreateObject("com.sun.star.ServiceManager")
    Catch
      _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
      mess = _oLocal.GetText(Asy.IdRes, "_#0552", "Export du modèle")
      MsgBox(_oLocal.GetText(Asy.IdRes, "_#0554", "Impossible de lancer le programme '%1'", _Nom_Tableur), MsgBoxStyle.Critical, mess)
      Exit Sub
    End Try

    ' Initialisation des paramètres de lancement
    Try
      _Phase_Tableur = "Get Desktop OpenOffice"
      oDesktop = oServiceManager.createInstance("com.sun.star.frame.Desktop")

      ' Each stop check sets fin and leaves the Try, so control goes straight to the Finally,
      ' which closes the unsaved document.
      If _frmAttente.ArretDemande Then
        fin = True
        Exit Try
      End If

      _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0957", "Création d'un classeur"), 42)

      _Phase_Tableur = "Add Book"
      ' The Hidden property keeps the new Calc window from showing while it is filled.
      ' "private:factory/scalc" with target "_blank" creates an empty spreadsheet in a new frame.
      ReDim aArgs(0)
      aArgs(0) = oServiceManager.Bridge_GetStruct("com.sun.star.beans.PropertyValue")
      aArgs(0).Name = "Hidden"
      aArgs(0).value = True
      oDocument = oDesktop.loadComponentFromURL("private:factory/scalc", "_blank", 0, aArgs)

      ' All content goes to the first sheet of the new document.
      oSheet = oDocument.getSheets().getByIndex(0)

      ' Configurer les colonnes
      oColumns = oSheet.GetColumns

      ' Locking the controllers suspends view updates during the many cell writes. The Finally
      ' unlocks them when the document is kept.
      oDocument.LockControllers()

      '' Style Frame 
      OO_Params.Line_Fin = oServiceManager.Bridge_GetStruct("com.sun.star.table.BorderLine")
      OO_Params.Line_Medium = oServiceManager.Bridge_GetStruct("com.sun.star.table.BorderLine")
      ' Two line weights are built, in UNO units of 1/100 mm: fine (40) and medium (60), both
      ' black.
      With OO_Params.Line_Fin
        .Color = 0  ' Couleur noir
        .InnerLineWidth = 0
        .OuterLineWidth = 40
        .LineDistance = 0
      End With
      With OO_Params.Line_Medium
        .Color = 0  ' Couleur noir
        .InnerLineWidth = 0
        .OuterLineWidth = 60
        .LineDistance = 0
      End With

      OO_Params.TableBorder_Quadrillage = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      ' The grid border puts a medium line around the outside and fine lines between cells; it is
      ' applied to the whole data block near the end.
      With OO_Params.TableBorder_Quadrillage
        .TopLine = OO_Params.Line_Medium
        .IsTopLineValid = True
        .BottomLine = OO_Params.Line_Medium
        .IsBottomLineValid = True
        .LeftLine = OO_Params.Line_Medium
        .IsLeftLineValid = True
        .RightLine = OO_Params.Line_Medium
        .IsRightLineValid = True
        .HorizontalLine = OO_Params.Line_Fin
        .IsHorizontalLineValid = True
        .VerticalLine = OO_Params.Line_Fin
        .IsVerticalLineValid = True
      End With

      'Frame Bas
      OO_Params.TableBorder_Bas_F = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      ' Only the lines whose Is...Valid flag is True are applied, so each of these partial borders
      ' changes just the sides it names and leaves the other sides as they are. OO_Params carries
      ' them to the header routines.
      With OO_Params.TableBorder_Bas_F
        .BottomLine = OO_Params.Line_Fin
        .IsBottomLineValid = True
      End With

      OO_Params.TableBorder_Bas_M = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      With OO_Params.TableBorder_Bas_M
        .BottomLine = OO_Params.Line_Medium
        .IsBottomLineValid = True
      End With

      'Frame Gauche
      OO_Params.TableBorder_Gauche_M_Bas_F = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      With OO_Params.TableBorder_Gauche_M_Bas_F
        .LeftLine = OO_Params.Line_Medium
        .IsLeftLineValid = True
        .BottomLine = OO_Params.Line_Fin
        .IsBottomLineValid = True
      End With

      OO_Params.TableBorder_Gauche_M_Bas_M = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      With OO_Params.TableBorder_Gauche_M_Bas_M
        .LeftLine = OO_Params.Line_Medium
        .IsLeftLineValid = True
        .BottomLine = OO_Params.Line_Medium
        .IsBottomLineValid = True
      End With

      'Frame Droite
      OO_Params.TableBorder_Droite_F = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      With OO_Params.TableBorder_Droite_F
        .RightLine = OO_Params.Line_Fin
        .IsRightLineValid = True
      End With

      'Frame Haut
      OO_Params.TableBorder_Haut_F = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      With OO_Params.TableBorder_Haut_F
        .TopLine = OO_Params.Line_Fin
        .IsTopLineValid = True
      End With

      OO_Params.TableBorder_Droite_M = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      With OO_Params.TableBorder_Droite_M
        .RightLine = OO_Params.Line_Medium
        .IsRightLineValid = True
      End With

      OO_Params.TableBorder_Haut_M = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      With OO_Params.TableBorder_Haut_M
        .TopLine = OO_Params.Line_Medium
        .IsTopLineValid = True
      End With

      'Arrondis
      OO_Params.TableBorder_Droite_F_Haut_M = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      With OO_Params.TableBorder_Droite_F_Haut_M
        .RightLine = OO_Params.Line_Fin
        .IsRightLineValid = True
        .TopLine = OO_Params.Line_Medium
        .IsTopLineValid = True
      End With

      OO_Params.TableBorder_Droite_M_Haut_M = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
      With OO_Params.TableBorder_Droite_M_Haut_M
        .RightLine = OO_Params.Line_Medium
        .IsRightLineValid = True
        .TopLine = OO_Params.Line_Medium
        .IsTopLineValid = True
      End With

      ' The id of the "@" text format is put on row header cells so their labels are not parsed as
      ' numbers.
      OO_Params.FormatId_String = Kernel.OoCalcTools.GetFormatId(oDocument, "@")

      ' Mettre les marges
      style_choix = Kernel.OoCalcTools.GetRangeText(OpenOffice_Export_Controle.Prem_lig - 1, 1, OpenOffice_Export_Controle.Prem_lig - 1, OpenOffice_Export_Controle.Prem_col - 1)
      oCellRange = oSheet.getCellRangeByName(style_choix)

      oCellRange.BottomBorder = OO_Params.Line_Medium
      ' This is the right edge of the corner block: column Prem_col-1, from Prem_lig_tableau down
      ' to Prem_lig-1.
      style_choix = Kernel.OoCalcTools.GetRangeText(OpenOffice_Export_Controle.Prem_lig_tableau, OpenOffice_Export_Controle.Prem_col - 1, OpenOffice_Export_Controle.Prem_lig - 1, OpenOffice_Export_Controle.Prem_col - 1)
      oCellRange = oSheet.getCellRangeByName(style_choix)
      oCellRange.RightBorder = OO_Params.Line_Medium
      ' GetCellByPosition is 0-based and takes the column first. (Prem_col-2, Prem_lig-2) is
      ' therefore the 1-based corner cell (Prem_col-1, Prem_lig-1), which gets both medium lines.
      oCell = oSheet.GetCellByPosition(OpenOffice_Export_Controle.Prem_col - 2, OpenOffice_Export_Controle.Prem_lig - 2)
      oCell.BottomBorder = OO_Params.Line_Medium
      oCell.RightBorder = OO_Params.Line_Medium

      If _frmAttente.ArretDemande Then
        fin = True
        Exit Try
      End If

      _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0958", "Création des entêtes de colonne"), 45)

      ' For each visible column item and each level up to 2, the controller's IdxCol,
      ' IdxCol_Visible and IdxRow are set before the header routine runs. A level with sublevels
      ' gets one call per subgroup instead of one for the group.
      For idx_item = 0 To _oCube.ColumnAxis.Count - 1
        OpenOffice_Export_Controle.IdxCol = idx_item

        If _oCube.ColumnAxis.Items(idx_item).Visible Then
          OpenOffice_Export_Controle.IdxCol_Visible = _oCube.ColumnAxis.Items(idx_item).VisibleIndex
          OpenOffice_Export_Controle.NumLevel = 0

          For idx_lev = _oCube.ColumnAxis.FirstLevelndex To 2
            OpenOffice_Export_Controle.IdxRow = idx_lev

            If _oCube.ColumnAxis.Level(idx_lev).NbSubLevels > 0 Then
              For idx = 0 To _oCube.ColumnAxis.Level(idx_lev).NbSubLevels - 1
                f_OpenOffice_Exporter_Entete_Colonne(oSheet, OpenOffice_Export_Controle, OO_Params, _oCube.ColumnAxis.Items(idx_item).Group(idx_lev).SubGroup(idx))
              Next
            Else
              f_OpenOffice_Exporter_Entete_Colonne(oSheet, OpenOffice_Export_Controle, OO_Params, _oCube.ColumnAxis.Items(idx_item).Group(idx_lev))
            End If
          Next
        End If
      Next

      If _frmAttente.ArretDemande Then
        fin = True
        Exit Try
      End If

      _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0959", "Création des entêtes de ligne"), 47)

      For idx_item = 0 To _oCube.RowAxis.Count - 1

        ' Attention, l'ordre des opération d'affectation dans les tableaux est important
        ' Il existe un objet "axe horizontal" (qui correspond aux colonnes) et un objet "axe vertical" (qui correspond aux lignes)

        If _oCube.RowAxis.Items(idx_item).Visible Then
          OpenOffice_Export_Controle.IdxRow_Visible = _oCube.RowAxis.Items(idx_item).VisibleIndex
          OpenOffice_Export_Controle.NumLevel = 0
          ' The row header levels end at 2. With nb_levels_row=2, levels 1 and 2 map to sheet
          ' columns NumLevel 1 and 2.
          For idx_lev = 3 - OpenOffice_Export_Controle.nb_levels_row To 2

            OpenOffice_Export_Controle.NumLevel += 1
            taille_span = _oCube.RowAxis.Items(idx_item).Group(idx_lev).Span
            ' A span of 0 marks a cell already covered by an earlier group's span, so it is
            ' skipped.
            If taille_span > 0 Then

              _Phase_Tableur = "Formating Row Header Level " & OpenOffice_Export_Controle.NumLevel
              ' The range covers the group's rows and columns NumLevel to NumLevel+2-idx_lev. With
              ' nb_levels_row=2, level 1 covers columns 1 to 2 and level 2 then restyles column 2
              ' alone.
              style_choix = Kernel.OoCalcTools.GetRangeText(OpenOffice_Export_Controle.Prem_lig + OpenOffice_Export_Controle.IdxRow_Visible, OpenOffice_Export_Controle.NumLevel, OpenOffice_Export_Controle.Prem_lig + OpenOffice_Export_Controle.IdxRow_Visible + taille_span - 1, OpenOffice_Export_Controle.NumLevel + 2 - idx_lev)
              oCellRange = oSheet.getCellRangeByName(style_choix)

              oCellRange.CellBackColor = Kernel.OoCalcTools.Color_to_Integer(_oCube.RowAxis.Items(idx_item).Group(idx_lev).Box.BackColor)
              oCellRange.NumberFormat = OO_Params.FormatId_String

              ' A group that reaches the last visible row closes the block with a medium bottom
              ' line; other groups get a fine one. Level 1 also gets the medium left edge. For
              ' example, VisibleIndex 8 with span 2 and 10 visible rows gives the medium line.
              If (OpenOffice_Export_Controle.IdxRow_Visible + (taille_span)) = _oCube.RowAxis.VisibleCount Then
                oCellRange.TableBorder = IIf(OpenOffice_Export_Controle.NumLevel = 1, OO_Params.TableBorder_Gauche_M_Bas_M, OO_Params.TableBorder_Bas_M)
              Else
                oCellRange.TableBorder = IIf(OpenOffice_Export_Controle.NumLevel = 1, OO_Params.TableBorder_Gauche_M_Bas_F, OO_Params.TableBorder_Bas_F)
              End If

            End If

          Next
        End If
      Next

      If _frmAttente.ArretDemande Then
        fin = True
        Exit Try
      End If

      _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0960", "Colorisation des cellules"), 50)

      _Phase_Tableur = "Data Cells Colorization"


      ' Only element [n, 0] of each colour table is read. White means no colour, so the default
      ' background is left in place.
      color_choix = _oCube.ColumnAxis.GetExportColors
      For idx_col = OpenOffice_Export_Controle.Prem_col To OpenOffice_Export_Controle.Dern_col
        ' A column colour is applied to the column's full data height. The index for column
        ' idx_col is idx_col-1.
        OpenOffice_Export_Controle.NumLevel = idx_col - 1 ' Car nb_levels_col a une unité d'écart avec idx_col
        style_choix = Kernel.OoCalcTools.GetRangeText(OpenOffice_Export_Controle.Prem_lig, idx_col, OpenOffice_Export_Controle.Dern_lig, idx_col)
        oCellRange = oSheet.getCellRangeByName(style_choix)
        If Not color_choix(OpenOffice_Export_Controle.NumLevel, 0) = Color.White Then oCellRange.CellBackColor = Kernel.OoCalcTools.Color_to_Integer(color_choix(OpenOffice_Export_Controle.NumLevel, 0))
      Next

      color_choix = _oCube.RowAxis.GetExportColors
      ' The row colours are applied after the column colours and span every data column, so a
      ' non-white row colour overrides the column colour in that row. The index is counted from
      ' Prem_lig_tableau.
      For idx_lig = OpenOffice_Export_Controle.Prem_lig To OpenOffice_Export_Controle.Dern_lig
        OpenOffice_Export_Controle.NumLevel = idx_lig - OpenOffice_Export_Controle.Prem_lig_tableau
        If Not color_choix(OpenOffice_Export_Controle.NumLevel, 0) = Color.White Then
          style_choix = Kernel.OoCalcTools.GetRangeText(idx_lig, OpenOffice_Export_Controle.Prem_col, idx_lig, OpenOffice_Export_Controle.Dern_col)
          oCellRange = oSheet.getCellRangeByName(style_choix)
          oCellRange.CellBackColor = Kernel.OoCalcTools.Color_to_Integer(color_choix(OpenOffice_Export_Controle.NumLevel, 0))
        End If
      Next

      If _frmAttente.ArretDemande Then
        fin = True
        Exit Try
      End If

      _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0961", "Formattage des cellules"), 52)

      ' Styles are looked up 0-based from the data origin, while sheet cells are 0-based from A1,
      ' hence the -1 on both axes. The cell's format code becomes a document format id, and the
      ' value is right-justified (3).
      For idx_col = OpenOffice_Export_Controle.Prem_col To OpenOffice_Export_Controle.Dern_col
        For idx_lig = OpenOffice_Export_Controle.Prem_lig To OpenOffice_Export_Controle.Dern_lig
          ' Choisir le style
          taille_style = _oCube.GetCellStyle(idx_lig - OpenOffice_Export_Controle.Prem_lig, idx_col - OpenOffice_Export_Controle.Prem_col)

          ' Appliquer le style de la case
          _Phase_Tableur = "Data Cell Formating"
          ' contenu, idx_lig and idx_col are passed to the error message in the Catch, so they
          ' always hold the position being worked on.
          contenu = taille_style.Format.ExcelFormat

          oCell = oSheet.GetCellByPosition(idx_col - 1, idx_lig - 1)
          oCell.NumberFormat = Kernel.OoCalcTools.GetFormatId(oDocument, taille_style.Format.ExcelFormat)
          oCell.HoriJustify = 3  'com.sun.star.table.CellHoriJustify.RIGHT;

        Next
      Next

      If _frmAttente.ArretDemande Then
        fin = True
        Exit Try
      End If

      _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0962", "Transfert des entêtes"), 55)

      ' Row header text is written as strings. Grid row r goes to 0-based sheet row
      ' r+Prem_lig_tableau-1; with Prem_lig_tableau=4, grid row 0 lands on sheet row 4. Each
      ' column is autofitted after it is filled.
      For idx_col = 0 To OpenOffice_Export_Controle.nb_levels_row - 1
        For idx_lig = 0 To OpenOffice_Export_Controle.nb_lig_tab_cube - 1

          _Phase_Tableur = "Row Header Cell Filling"
          contenu = Collection(idx_lig, idx_col)
          oCell = oSheet.GetCellByPosition(idx_col, idx_lig + OpenOffice_Export_Controle.Prem_lig_tableau - 1)
          oCell.String = contenu
        Next

        _Phase_Tableur = "Autofit Column"
        oColumns.getByIndex(idx_col).OptimalWidth = True
      Next

      ' Column header rows are written across every grid column, so the corner cells already
      ' written above are written again with the same grid values.
      For idx_col = 0 To OpenOffice_Export_Controle.nb_col_tab_cube - 1
        For idx_lig = 0 To OpenOffice_Export_Controle.nb_levels_col - 1
          _Phase_Tableur = "Column Header Cell Filling"
          contenu = Collection(idx_lig, idx_col)
          oCell = oSheet.GetCellByPosition(idx_col, idx_lig + OpenOffice_Export_Controle.Prem_lig_tableau - 1)
          oCell.String = contenu
        Next
      Next


      For idx_col = OpenOffice_Export_Controle.nb_levels_row To OpenOffice_Export_Controle.nb_col_tab_cube - 1

        If _frmAttente.ArretDemande Then
          fin = True
          Exit Try
        End If
        ' Progress runs from 70 to just under 100 by column. For example, column 5 of 20 gives
        ' 70+Floor(7.5)=77.
        pourcentage = CInt(70 + Math.Floor(idx_col / OpenOffice_Export_Controle.nb_col_tab_cube * 30))
        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0963", "Transfert de la colonne %1", idx_col), pourcentage)

        For idx_lig = OpenOffice_Export_Controle.nb_levels_col To OpenOffice_Export_Controle.nb_lig_tab_cube - 1
          _Phase_Tableur = "Data Cell Filling : " & Collection(idx_lig, idx_col)
          contenu = Collection(idx_lig, idx_col)
          oCell = oSheet.GetCellByPosition(idx_col, idx_lig + OpenOffice_Export_Controle.Prem_lig_tableau - 1)
          ' Val reads only a leading number and accepts only "." as the decimal separator,
          ' whatever the culture; text with no leading number stores 0.
          oCell.Value = Val(contenu)
        Next
        _Phase_Tableur = "Autofit Column"
        oColumns.getByIndex(idx_col).OptimalWidth = True
      Next

      If _frmAttente.ArretDemande Then
        fin = True
        Exit Try
      End If

      _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0964", "Dessin des bordures"), 95)

      ' Bordure
      _Phase_Tableur = "Borders Drawing"
      idx_col = 0
      idx_lig = 0
      contenu = ""

      style_choix = Kernel.OoCalcTools.GetRangeText(OpenOffice_Export_Controle.Prem_lig, OpenOffice_Export_Controle.Prem_col, OpenOffice_Export_Controle.Dern_lig, OpenOffice_Export_Controle.Dern_col)
      oCellRange = oSheet.getCellRangeByName(style_choix)
      ' The grid border covers exactly the data block, from Prem_lig/Prem_col to
      ' Dern_lig/Dern_col.
      oCellRange.TableBorder = OO_Params.TableBorder_Quadrillage

      _Phase_Tableur = "Titles"
      ' The title goes in the middle column. With 7 columns, Ceiling(3.5)=4, which is 0-based
      ' index 3. Line breaks are replaced by spaces so the title stays on one row, and weight 150
      ' is bold.
      idx_col = CInt(Math.Ceiling(OpenOffice_Export_Controle.nb_col_tab_cube / 2))

      oCell = oSheet.GetCellByPosition(idx_col - 1, 0)
      oCell.String = _oCube.Title.Text.Replace(vbCrLf, " ")
      oCell.CharWeight = 150
      oCell.HoriJustify = 2  'com.sun.star.table.CellHoriJustify.CENTER;
      oCell.IsTextWrapped = False

      ' The axis title sits under the title in row 2, and the subtitle starts in A3, both without
      ' wrapping.
      oCell = oSheet.GetCellByPosition(idx_col - 1, 1)
      oCell.string = _oCube.AxisTitle.Get_FullText()
      oCell.HoriJustify = 2  'com.sun.star.table.CellHoriJustify.CENTER;
      oCell.IsTextWrapped = False

      oCell = oSheet.GetCellByPosition(0, 2)
      oCell.string = _oCube.SubTitle.Text.Replace(vbCrLf, " ")
      oCell.IsTextWrapped = False

    Catch exp As Exception
      ' The wait window is closed first so the error message is not hidden behind it.
      _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
      f_Message_Erreur_Exception_Export(exp, idx_lig, idx_col, contenu, "OpenOffice")

    Finally
      Try
        ' The window may already be closed by the Catch, so this second close sits in its own
        ' empty Try.
        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
      Catch
      End Try

      Try
        ' Libère tous les objets et les liste de Windows
        If fin Then oDocument.close(False)

        ' A stopped export discards the document. Otherwise the hidden window is shown and its
        ' controllers unlocked, so the user sees the finished sheet.
        If fin AndAlso new_fenetre_excel Then
          oDesktop.Terminate()
        Else
          oDocument.getCurrentController().getFrame().getContainerWindow().setVisible(True)
          oDocument.UnlockControllers()
        End If
      Catch
      End Try

      ' The remaining references are released in reverse order of creation. The cell and range
      ' references are only cleared, not released through Marshal.
      oCellRange = Nothing
      oCell = Nothing

      If Not oColumns Is Nothing Then
        Runtime.InteropServices.Marshal.ReleaseComObject(oColumns)
        oColumns = Nothing
      End If

      If Not oSheet Is Nothing Then
        Runtime.InteropServices.Marshal.ReleaseComObject(oSheet)
        oSheet = Nothing
      End If

      If Not oDocument Is Nothing Then
        Runtime.InteropServices.Marshal.ReleaseComObject(oDocument)
        oDocument = Nothing
      End If

      If Not oDesktop Is Nothing Then
        Runtime.InteropServices.Marshal.ReleaseComObject(oDesktop)
        oDesktop = Nothing
      End If

      If Not oServiceManager Is Nothing Then
        Runtime.InteropServices.Marshal.ReleaseComObject(oServiceManager)
        oServiceManager = Nothing
      End If

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Try

  End Sub
End Class
