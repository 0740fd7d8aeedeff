' Exports the cube's grid to a spreadsheet by two routes: one helper formats and merges a
' column-header block directly in an OpenOffice sheet through late-bound calls, and the other
' route sends the grid to Volume Media Center through a client connection. The VMC export takes
' the cube as a string matrix, stores header and data bounds in a ClaExportController, then sends
' in this order: configuration, two title lines, one multi-level header per visible column, one
' per visible row, the detail row type, one value list per data row, and a final call. Both
' column-header helpers advance the controller's NumLevel once per call, so NumLevel is the row or
' slot a group lands in. A colour array shared between calls keeps the last shown group colour per
' level, and sub-groups with no span inherit it. _Phase_Tableur holds the current step name so a
' failure message can say where the export stopped.
Imports System.Drawing.Color
Imports System.Threading
Imports ClosedXML
Imports ClosedXML.Excel
Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexCube
Imports VsVisu

Partial Public Class claWinCube

    ' Infos export tableur:

#Region "Fonctions Propres à OpenOffice"

    '*************************************************************************************************************
    ' Objet   : Formatage des entetes Colonnes
    ' Entrée  : Information sur les arbres d'axes (ref donc modifiées)
    '			p_OOStyle instance des styles à atribuer aux cellules
    '			p_group : groupe traité
    '*************************************************************************************************************
    Private Sub f_OpenOffice_Exporter_Entete_Colonne(ByRef p_ooSheet As Object, ByRef p_Controller As ClaExportController, p_OOStyle As ClaExportooStyle, p_Group As VSCubeHeaderGroup)
        Dim o_OO_cell As Object
        Dim s_RangeName As String

        ' NumLevel advances before the Span test, so a group with nothing to show still takes up
        ' its level and the groups after it keep their row position.
        p_Controller.NumLevel += 1       'Memorise le N° Colonne de la cellule

        If p_Group.Span = 0 Then Exit Sub   'Pas de titre à ajouter

        ' Formatage des entetes Colonnes (Libellé de groupe)
        _Phase_Tableur = "Formating Column Header Level " & p_Controller.NumLevel

        ' Ranking calculated headers stretch the coloured block down to the row just above the
        ' data (Prem_lig - 1). Other headers end at NumLevel + 1 - IdxRow + Prem_lig_tableau.
        ' Example: NumLevel 1, IdxRow 1, Prem_lig_tableau 3, Prem_col 2, IdxCol_Visible 0, Span 3
        ' gives rows 3 to 4 over columns 2 to 4.
        If p_Group.Header.IsCalc AndAlso p_Group.Header.Calc.IsRanking Then
            s_RangeName = GetRangeText(p_Controller.NumLevel + p_Controller.Prem_lig_tableau - 1, p_Controller.Prem_col + p_Controller.IdxCol_Visible, p_Controller.Prem_lig - 1, p_Controller.Prem_col + p_Controller.IdxCol_Visible + p_Group.Span - 1)
        Else
            s_RangeName = GetRangeText(p_Controller.NumLevel + p_Controller.Prem_lig_tableau - 1, p_Controller.Prem_col + p_Controller.IdxCol_Visible, p_Controller.NumLevel + 1 - p_Controller.IdxRow + p_Controller.Prem_lig_tableau, p_Controller.Prem_col + p_Controller.IdxCol_Visible + p_Group.Span - 1)
        End If

        ' The whole block gets the group's back colour, the string number format from the style
        ' set and vertical justification code 1.
        o_OO_cell = p_ooSheet.getCellRangeByName(s_RangeName)
        o_OO_cell.CellBackColor = OoCalcTools.Color_to_Integer(p_Group.Box.BackColor)
        o_OO_cell.NumberFormat = p_OOStyle.FormatId_String
        o_OO_cell.VertJustify = 1
        ' Level 1 always gets the M top border. Deeper levels get the F top border only when the
        ' group's box shows its top side, and otherwise keep whatever border they had.
        If p_Controller.NumLevel = 1 Then
            o_OO_cell.TableBorder = p_OOStyle.TableBorder_Haut_M
        Else
            If p_Group.Box.BorderVisible.HasFlag(eCubeSide.Top) Then
                o_OO_cell.TableBorder = p_OOStyle.TableBorder_Haut_F
            End If
        End If

        ' This second range is only the group's own label row over the same columns, so the merge
        ' and centring apply to one row and the rows below it in the block stay separate cells.
        s_RangeName = GetRangeText(p_Controller.NumLevel + p_Controller.Prem_lig_tableau - 1, p_Controller.Prem_col + p_Controller.IdxCol_Visible, p_Controller.NumLevel + p_Controller.Prem_lig_tableau - 1, p_Controller.Prem_col + p_Controller.IdxCol_Visible + p_Group.Span - 1)
        o_OO_cell = p_ooSheet.getCellRangeByName(s_RangeName)

        o_OO_cell.HoriJustify = 2
        o_OO_cell.Merge(True)

        ' A group ending on the axis's last visible column closes the table with the M right
        ' border. Example: IdxCol_Visible 4 + Span 2 = VisibleCount 6 gives M. Any other group
        ' gets F.
        If p_Controller.IdxCol_Visible + p_Group.Span = _oCube.ColumnAxis.VisibleCount Then
            o_OO_cell.TableBorder = p_OOStyle.TableBorder_Droite_M
        Else
            o_OO_cell.TableBorder = p_OOStyle.TableBorder_Droite_F
        End If

    End Sub

#End Region

#Region "Fonctions Propres à Volume Media Center (Plug-in Word et Excel)"

    ''' <summary>
    ''' Runs the whole export on the calling thread while a separate thread shows the wait window.
    ''' After the document is created, each step runs only while bln_Ok is still True, so the first
    ''' refusal skips every later step except disconnecting, closing the window and reporting.
    ''' </summary>
    Private Sub f_VMC_Exporter()

        Dim o_VMC As New CalreVo.Kernel.claClientVMCTableur("05")             'Envoi le type du client Version Windows
        ' Rows come first and columns second. Column-header rows and row-header columns sit before
        ' the data in both directions.
        Dim tabCube(,) As String                   'Tableau représentant tout le cube, c'est a dire en fait les données de la grille
        ' Despite its name, this holds the "value/Fformat" strings of one data row and is cleared
        ' for each row.
        Dim tabColors As New List(Of String)
        Dim s_valeur As String
        Dim tabColors_Cube(,) As Color             'Tableau contenant les couleurs de l'ecran (Colonnes * Lignes)
        Dim s_color As Color
        Dim keyType As ReflexCube.VSCubeStyle
        Dim tab_StylesCol() As String              '(Haut, Bas))
        Dim tab_Color_Col() As Color
        ' Keeps, for each level, the colour of the last group that had a span, so a group with no
        ' span can reuse it.
        Dim tab_Color_Prec_Col() As Color               '(Haut, Bas))
        Dim Idx_LevelCol As Integer = 0
        Dim num_axe As Integer = 0
        Dim num_Idx As Integer = 0
        Dim num_Lig As Integer = 0
        Dim num_Col As Integer = 0
        Dim o_controller As ClaExportController
        Dim bln_Ok As Boolean = True
        Dim s_Title As String = ""   'Construction du titre du MsgBox en fonction du contexte
        Dim s_msg As String = ""

        s_Title = _oLocal.GetText(Asy.IdRes, "_#0552", "Export du modèle")

        ' An empty report exports nothing: no wait window is opened and no connection is made.
        If _oCube.ReportTable.Rows.Count = 0 Then Exit Sub

        ' On change la souris en attente
        Cursor.Current = Cursors.WaitCursor

        ' The auto-reset handle is waited on until something sets it. Only after that are progress
        ' messages sent to _frmAttente.
        _frmCube._EventHandle(0) = New EventWaitHandle(False, EventResetMode.AutoReset)
        Dim fenetre_attente As New Thread(AddressOf _frmCube.Cube_Thread_Fenetre_Attente)
        fenetre_attente.Start(_oLocal.GetText(Asy.IdRes, "_#0793", "Export %1 du cube", _Nom_Tableur))
        WaitHandle.WaitAny(_frmCube._EventHandle)

        ' Each step label is paired with a progress value; this run uses 0, 35, 50 and 60.
        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#1402", "Connexion à Volume Media Center"), 0)

        'Connection au serveur
        If Not o_VMC.Connexion_Serveur(_oBag.UserGlobalSettings.Tableur.Numero_Port) Then
            ' This failure path closes the window through the form's delegate and restores the
            ' cursor before showing the message.
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
            Cursor.Current = Cursors.Default
            MsgBox(o_VMC.Message_Erreur, vbCritical, s_Title)
            Exit Sub
        End If

        'Verifier la version de VMC
        If Not o_VMC.Version_VMC_Compatible Then
            o_VMC.Deconnexion_Serveur()
            _frmCube.Formulaire_Fermer_Fenetre_Attente()

            s_msg = _oLocal.GetText(Asy.IdRes, "_#1403", "Votre version de VMC est trop ancienne")
            ' "?" stands for a version that was not reported, so it is left out of the message.
            If o_VMC.Version_VMC <> "?" Then
                s_msg &= " (" & o_VMC.Version_VMC & ")"
            End If
            s_msg &= vbCrLf & _oLocal.GetText(Asy.IdRes, "_#1404",
        "Veuillez mettre à jour Volume Media Center.")
            MsgBox(s_msg, vbCritical, s_Title)
            Exit Sub
        End If


        ' Cancellation is checked only here and once more after the grid is built. After the
        ' document is created, a cancel request no longer stops the transfer.
        If _frmAttente.ArretDemande Then
            o_VMC.Deconnexion_Serveur()
            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            Exit Sub
        End If

        ' The returned matrix already holds the header texts as well as the cell values.
        tabCube = _oCube.Exporter_VMC()


        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0955", "Analyse du modèle"), 35)

        'Création du contrôleur
        o_controller = f_Export_Creer_Controller(tabCube)

        ' Example: 2 column levels, 3 row levels and a 10 x 8 matrix give Prem_lig 2, Dern_lig 9,
        ' Prem_col 3 and Dern_col 7. Prem_lig_tableau 0 means header rows are counted from the top
        ' of the matrix.
        With o_controller
            .Prem_lig_tableau = 0                              'Première ligne de texte

            .Prem_lig = .nb_levels_col                            'Première ligne
            .Dern_lig = .nb_lig_tab_cube - 1        'Derniere ligne
            .Prem_col = .nb_levels_row                            'Première col
            .Dern_col = .nb_col_tab_cube - 1          'Derniere col
        End With

        If _frmAttente.ArretDemande Then
            o_VMC.Deconnexion_Serveur()
            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            Exit Sub
        End If

        'L'export Grid est paramétrable en ajoutant des propriétés de mise en forme des cellules:
        o_VMC.Donnees_Avec_Format = True

        ' STEP 3 : Création de notre tableur

        _Phase_Tableur = "Starting VMC Export"
        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#1405", "Transfert du modèle"), 50)

        ' This is the last step that exits on its own. From here on, failures only clear bln_Ok.
        If Not o_VMC.Initialiser_Nouveau_Document Then
            o_VMC.Deconnexion_Serveur()
            _frmCube.Formulaire_Fermer_Fenetre_Attente()

            s_msg = _oLocal.GetText(Asy.IdRes, "_#1406", "Communication impossible avec Volume Media Center.") & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#1407", "Veuillez réessayer dans quelques instants.")
            MsgBox(s_msg, vbCritical, s_Title)
            Exit Sub
        End If

        ' STEP 2 : Initialisation de la feuille de calcul
        ' Couleurs de fonds par COL
        '                   0=libell.
        '                       +1 
        '                       +2
        '                       +3 
        '                       +4
        '                       +5      0     1    2=haut   3=bas=icones  
        '                       +6   +colo horiz.  + colo vert.    
        '                       +7   +  -------------> 
        '                           col

        If bln_Ok Then
            ' The column and row level counts are sent so that each multi-level header call below
            ' carries exactly that many entries.
            If Not o_VMC.Configurer(o_controller.nb_levels_col, o_controller.nb_levels_row, "D", "1") Then bln_Ok = False
        End If

        If bln_Ok Then
            If Not o_VMC.Definir_Valeurs_Defaut(11, 11) Then bln_Ok = False
        End If

        If bln_Ok Then
            ' Trailing spaces are trimmed and line breaks become spaces, so each title goes as a
            ' single line.
            If Not o_VMC.Ajouter_Ligne_Titre(_oCube.Title.Text.TrimEnd.Replace(vbCrLf, " ")) Then bln_Ok = False
        End If

        If bln_Ok Then
            If Not o_VMC.Ajouter_Ligne_Titre(_oCube.SubTitle.Text.TrimEnd.Replace(vbCrLf, " ")) Then bln_Ok = False
        End If

        ' Formatage des entetes colonnes
        If bln_Ok Then


            _Phase_Tableur = "Column Headers"

            'Les entêtes Colonnes
            tabColors_Cube = _oCube.ColumnAxis.GetExportColors
            ' Sized once, outside the column loop, so a column whose group has no span at some
            ' level inherits the colour set by an earlier visible column at that level.
            ReDim tab_Color_Prec_Col(o_controller.nb_levels_col - 1)

            For num_Col = 0 To _oCube.ColumnAxis.Count - 1

                If _oCube.ColumnAxis(num_Col).Visible Then

                    ' Lance le formatage des entêtes colonnes
                    o_controller.IdxCol_Visible = _oCube.ColumnAxis(num_Col).VisibleIndex
                    ReDim tab_StylesCol(o_controller.nb_levels_col - 1)
                    ReDim tab_Color_Col(o_controller.nb_levels_col - 1)
                    ' Reset to -1 so the helper's first increment writes slot 0.
                    o_controller.NumLevel = -1
                    s_color = White

                    ' Levels run from FirstLevelndex to 2. A level with sub-levels adds one slot
                    ' per sub-level instead of one for itself, and the total must fit the
                    ' nb_levels_col slots.
                    For num_axe = _oCube.ColumnAxis.FirstLevelndex To 2
                        o_controller.IdxRow = num_axe
                        If (_oCube.ColumnAxis.Level(num_axe).NbSubLevels > 0) Then
                            For Idx_LevelCol = 0 To _oCube.ColumnAxis.Level(num_axe).NbSubLevels - 1
                                'Si un sous groupe est invisible, on affecte le groupe haut à ses lignes suivantes
                                f_VMC_Exporter_Entete_Colonne(tabCube, tab_StylesCol, tab_Color_Col, tab_Color_Prec_Col, o_controller, _oCube.ColumnAxis(num_Col).Group(num_axe).SubGroup(Idx_LevelCol))
                            Next
                        Else
                            f_VMC_Exporter_Entete_Colonne(tabCube, tab_StylesCol, tab_Color_Col, tab_Color_Prec_Col, o_controller, _oCube.ColumnAxis(num_Col).Group(num_axe))
                        End If
                    Next

                    'Les entêtes colonnes
                    s_color = tabColors_Cube(o_controller.Prem_col + o_controller.IdxCol_Visible, 0)
                    ' The background colour is taken from the exported colours at (Prem_col +
                    ' IdxCol_Visible, 0). If VMC refuses a header, the column loop stops there.
                    If Not o_VMC.Ajouter_Entete_Colonne_MultiNiveaux(tab_StylesCol, tab_Color_Col, s_color) Then
                        bln_Ok = False
                        Exit For
                    End If

                End If
            Next
        End If

        If bln_Ok Then
            _Phase_Tableur = "Row Headers"

            'Les entêtes Lignes
            tabColors_Cube = _oCube.RowAxis.GetExportColors
            ' The same inheritance as for columns, rebuilt for the row axis with its own level
            ' count.
            ReDim tab_Color_Prec_Col(o_controller.nb_levels_row - 1)

            For num_Lig = 0 To _oCube.RowAxis.Count - 1
                If _oCube.RowAxis(num_Lig).Visible Then

                    ' Lance le formatage des entêtes lignes
                    o_controller.IdxRow_Visible = _oCube.RowAxis(num_Lig).VisibleIndex
                    ReDim tab_StylesCol(o_controller.nb_levels_row - 1)
                    ReDim tab_Color_Col(o_controller.nb_levels_row - 1)
                    o_controller.NumLevel = -1
                    s_color = White

                    For num_Idx = _oCube.RowAxis.FirstLevelndex To 2
                        ' Row-header text is read from the row's data line at column NumLevel,
                        ' because row headers fill the leftmost columns of the matrix.
                        o_controller.NumLevel += +1

                        'Texte de la cellule
                        tab_StylesCol(o_controller.NumLevel) = tabCube(o_controller.Prem_lig + o_controller.IdxRow_Visible, o_controller.NumLevel)

                        'Couleurs de la cellule
                        If _oCube.RowAxis(num_Lig).Group(num_Idx).Span > 0 Then                     'Mais si on est sur le deuxieme null
                            ' A group with a span sets its colour for this level and every deeper
                            ' level, so deeper sub-groups with no span show the colour of the
                            ' group above them.
                            tab_Color_Col(o_controller.NumLevel) = _oCube.RowAxis(num_Lig).Group(num_Idx).Box.BackColor
                            For idx = o_controller.NumLevel To _oCube.RowAxis.NbLevels - 1
                                tab_Color_Prec_Col(idx) = _oCube.RowAxis(num_Lig).Group(num_Idx).Box.BackColor
                            Next
                        Else
                            ' A span of 0 means the cell sits under a group shown earlier, so it
                            ' reuses that group's stored colour.
                            tab_Color_Col(o_controller.NumLevel) = tab_Color_Prec_Col(o_controller.NumLevel)
                        End If

                    Next

                    'Les entêtes lignes
                    s_color = tabColors_Cube(o_controller.Prem_lig + o_controller.IdxRow_Visible, 0)
                    ' For rows, the first index of the export colour matrix is the row position
                    ' (Prem_lig + IdxRow_Visible).
                    If Not o_VMC.Ajouter_Entete_Ligne_MultiNiveaux(tab_StylesCol, tab_Color_Col, s_color) Then
                        bln_Ok = False
                        Exit For
                    End If

                End If
            Next
        End If

        If bln_Ok Then
            _Phase_Tableur = "Type Of Rows"

            'Style de la derniere ligne
            If Not o_VMC.Ajouter_Type_Ligne_Detail() Then bln_Ok = False
        End If

        If bln_Ok Then
            _Phase_Tableur = "Data Cell Filling"

            'Pour chaque ligne
            For num_Lig = o_controller.Prem_lig To o_controller.Dern_lig

                tabColors.Clear()

                'Pour chaque colonne
                For num_col = o_controller.Prem_col To o_controller.Dern_col

                    ' GetCellStyle takes zero-based data coordinates, so the header offsets are
                    ' subtracted. At num_Lig = Prem_lig and num_col = Prem_col it reads cell (0,
                    ' 0).
                    keyType = _oCube.GetCellStyle(num_Lig - o_controller.Prem_lig, num_col - o_controller.Prem_col)

                    s_valeur = tabCube(num_Lig, num_col).Trim

                    ' Example: " 12.5 " with Excel format "0.00" becomes "12.5/F0.00". The suffix
                    ' is what makes Donnees_Avec_Format meaningful.
                    s_valeur = s_valeur & "/F" & keyType.Format.ExcelFormat
                    tabColors.Add(s_valeur)
                Next

                'Si erreur sur une ligne :
                If Not o_VMC.Ajouter_Donnees_Detail(tabColors) Then
                    ' Rows are sent one call at a time, and the first refused row ends the data
                    ' transfer.
                    bln_Ok = False
                    Exit For
                End If
                'Passage à la ligne suivante

            Next
        End If

        If bln_Ok Then
            _Phase_Tableur = "End Of Document"
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#1408", "Export Excel par Volume Media Center"), 60)
            If Not o_VMC.Finaliser_Document() Then bln_Ok = False
        End If

        ' Every path that reaches here disconnects, whether the steps succeeded or not.
        o_VMC.Deconnexion_Serveur()

        ' Any error while closing the wait window is swallowed, so the cursor reset and the
        ' failure message still happen.
        Try
            _frmCube.Formulaire_Fermer_Fenetre_Attente()
        Catch ex As Exception
        End Try

        ' On repasse la souris en normal
        Cursor.Current = Cursors.Default

        If Not bln_Ok Then
            ' The message names the export target and the last phase reached, followed by VMC's
            ' own error text.
            s_msg = "Internal Error : Export " & _Nom_Tableur & "-->" & _Phase_Tableur
            s_msg = s_msg & vbCrLf & o_VMC.Message_Erreur
            MsgBox(s_msg, vbCritical, s_Title)
        End If

    End Sub


    '*************************************************************************************************************
    ' Objet   : Formatage des entetes Colonnes pour VMC
    ' Entrée  : Information sur les arbres d'axes (ref donc modifiées)
    '           tableau des données du cube
    '           tableau stile des cellules
    '           tableau couleurs des cellules
    '*************************************************************************************************************
    Private Sub f_VMC_Exporter_Entete_Colonne(ByRef w_tab_cube As String(,), ByRef w_tab_Titre As String(), ByRef w_tab_Color() As Color, ByRef w_tab_Color_Prec() As Color, ByRef p_Controller As ClaExportController, p_Group As VSCubeHeaderGroup)

        ' Fills one slot per call. The text comes from matrix row NumLevel at the column's
        ' position, since column headers occupy the top rows. Example: NumLevel 1, Prem_col 3,
        ' IdxCol_Visible 2 reads tabCube(1, 5).
        p_Controller.NumLevel += 1

        'Le contenu de la cellule
        w_tab_Titre(p_Controller.NumLevel) = w_tab_cube(p_Controller.NumLevel, p_Controller.Prem_col + p_Controller.IdxCol_Visible)

        ' Same colour rule as for rows: a group with a span sets its own slot and every deeper
        ' slot in the shared array. A group with no span copies the stored colour for its level.
        If p_Group.Span > 0 Then                 'Pas de libellé si sous groupe ?
            w_tab_Color(p_Controller.NumLevel) = p_Group.Box.BackColor
            For idx = p_Controller.NumLevel To _oCube.ColumnAxis.NbLevels - 1
                w_tab_Color_Prec(idx) = p_Group.Box.BackColor
            Next
        Else
            w_tab_Color(p_Controller.NumLevel) = w_tab_Color_Prec(p_Controller.NumLevel)
        End If

    End Sub

#End Region


End Class
