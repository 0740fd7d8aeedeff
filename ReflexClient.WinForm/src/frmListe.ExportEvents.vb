' Exports the list grid to a spreadsheet (directly, or streamed to a relay server through
' claClientVMCTableur) or to a file, prepares and lays out printed pages, and forwards the form's
' selection, filter, time-axis, sort, print-option and menu events. Both export routines start
' Thread_Fenetre_Attente on a background thread and block on _EventHandle. They then drive the
' waiting window _frmAttente through Invoke, rebuild the grid with Grille_Charger when
' _RecalculerListe is set, and close that window at the end. Most option handlers end with
' Formulaire_Demande_Recalcul, so a change is recorded for a later rebuild rather than applied at
' once.
Imports System.Threading
Imports System.Threading.Thread

Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports ReflexCube
Imports ReflexClient.AppLayer


Partial Public Class frmListe
    Inherits System.Windows.Forms.Form

    '16/03/06 : Recalcul de liste. Réaffichage  Text d'avancement + Relais
    Private Sub Grille_Exporter_Tableur()

        ' Builds the waiting-window caption from resource _#0944, with %1 set to the export target
        ' taken from the user's spreadsheet settings. Relais takes precedence over Logiciel, so
        ' when Relais is on, Logiciel is not consulted.
        Dim Attente_Text As String
        If _oBag.UserGlobalSettings.Tableur.Relais = True Then
            Attente_Text = _oLocal.GetText(Asy.IdRes, "_#0944", "Export %1 de la liste", "VMC")  '#0944 (Export %1 de la liste) + Paramètre %1
        Else
            If _oBag.UserGlobalSettings.Tableur.Logiciel = eVSLogicielTableur.Excel Then
                Attente_Text = _oLocal.GetText(Asy.IdRes, "_#0944", "Export %1 de la liste", "Excel") '#0944 (Export %1 de la liste) + Paramètre %1
            Else
                Attente_Text = _oLocal.GetText(Asy.IdRes, "_#0944", "Export %1 de la liste", "OpenOffice") '#0944 (Export %1 de la liste) + Paramètre %1
            End If
        End If

        ' The waiting window runs on its own thread and receives the caption as the thread
        ' parameter, while this thread loads and exports the grid.
        Dim oThread As Thread
        ' The handle at index 0 is replaced with a new, unsignalled auto-reset event before the
        ' thread starts.
        _EventHandle(0) = New EventWaitHandle(False, EventResetMode.AutoReset)
        oThread = New Thread(New ParameterizedThreadStart(AddressOf Thread_Fenetre_Attente))
        oThread.Start(Attente_Text)
        ' WaitAny blocks this thread until a handle in _EventHandle is signalled. The Invoke calls
        ' on _frmAttente below need that window to exist, so they must not move above this wait.
        WaitHandle.WaitAny(_EventHandle)

        ' When options changed since the last load, the grid is rebuilt first so the export
        ' reflects them. A stop requested from the waiting window during the rebuild closes the
        ' window and abandons the export without a message.
        If _RecalculerListe Then
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0693", "Construction de la liste"), 2) '#0693 (Construction de la liste)
            Grille_Charger(False)
            If _frmAttente.ArretDemande Then
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer) 'La fonction de fermeture de la fenètre d'attente doit passer par une délegate
                Exit Sub
            End If
        End If
        '22/10/2009 - On met à jour le titre juste avant de lancer le tableur car dans le cas d'un export existant,
        '             on avait amélioré son rafraichissement mais il se faisait encore trop tard.
        gri_Liste.CaptionText = _Nom_Liste

        ' Same precedence as the caption: with Relais on, the grid is sent through VMC_Exporter.
        ' Otherwise the grid's own export method for the configured spreadsheet software runs.
        If _oBag.UserGlobalSettings.Tableur.Relais = True Then
            VMC_Exporter()
        Else
            If _oBag.UserGlobalSettings.Tableur.Logiciel = eVSLogicielTableur.Excel Then
                gri_Liste.ExportExcel()
            Else
                gri_Liste.ExportOpenOffice()
            End If
        End If

        ' The close is guarded because, whenever the list has rows, VMC_Exporter closes the
        ' waiting window itself on every path it takes. A second Invoke on that window can then
        ' throw, and the exception is swallowed here.
        Try
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer) 'La fonction de fermeture de la fenètre d'attente doit passer par une délegate
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Asks for a target path in a SaveFileDialog preset for the type in
    ''' _dicTypeExportFichier.SelectedItem. It then uses the same waiting-window sequence as
    ''' Grille_Exporter_Tableur, rebuilds the grid if needed and writes the file in that format.
    ''' Cancelling the dialog does nothing.
    ''' </summary>
    Private Sub Grille_Exporter_Fichier()
        Dim Fichier_Cible As String
        ' Stays False unless an export call returns True. An exception or an unlisted type leaves
        ' it False, which suppresses the success message at the end.
        Dim Export_Ok As Boolean

        Dim Dialogue As New SaveFileDialog()
        Dialogue.Title = _oLocal.GetText(Asy.IdRes, "_#1727", "Exporter dans un fichier")
        ' The default name is the list name passed through FileTools.Convert_String_to_FileName,
        ' followed by a dot and the selected extension; for extension csv it ends in ".csv".
        Dialogue.FileName = FileTools.Convert_String_to_FileName(_Nom_Liste) & "." & _dicTypeExportFichier.SelectedItem.Extension
        Dialogue.DefaultExt = _dicTypeExportFichier.SelectedItem.Extension
        ' The filter alternates description and pattern. With Description "CSV", Extension "csv"
        ' and the default resource text, it reads "CSV|*.csv|Tous les fichiers (*.*)|*.*", and
        ' FilterIndex 1 (one-based) preselects the typed entry rather than all files.
        Dialogue.Filter = _dicTypeExportFichier.SelectedItem.Description & "|*." & _dicTypeExportFichier.SelectedItem.Extension _
            & "|" & _oLocal.GetText(Asy.IdRes, "_#0924", "Tous les fichiers") & " (*.*)|*.*"
        Dialogue.FilterIndex = 1
        ' RestoreDirectory makes the dialog put the process's current directory back after it
        ' closes.
        Dialogue.RestoreDirectory = True
        If Dialogue.ShowDialog() = DialogResult.OK Then
            Fichier_Cible = Dialogue.FileName
            Dialogue = Nothing

            Dim oThread As Thread
            ' Same waiting-window handshake as the spreadsheet export, with resource _#1727 as the
            ' caption.
            _EventHandle(0) = New EventWaitHandle(False, EventResetMode.AutoReset)
            oThread = New Thread(New ParameterizedThreadStart(AddressOf Thread_Fenetre_Attente))
            oThread.Start(_oLocal.GetText(Asy.IdRes, "_#1727", "Exporter dans un fichier")) 'Export dans un fichier
            WaitHandle.WaitAny(_EventHandle)

            ' Rebuild and cancellation work as in the spreadsheet export. A stop during the
            ' rebuild writes no file and shows no message.
            If _RecalculerListe Then
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0693", "Construction de la liste"), 2) '#0693 (Construction de la liste)
                Grille_Charger(False)
                If _frmAttente.ArretDemande Then
                    _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer) 'La fonction de fermeture de la fenètre d'attente doit passer par une délegate
                    Exit Sub
                End If
            End If
            '22/10/2009 - On remet le titre juste avant de créer l'export car dans le cas d'un export existant,
            '             on avait amélioré son rafraichissement mais il se faisait encore trop tard.
            'On met à jour le titre de la grille
            gri_Liste.CaptionText = _Nom_Liste

            Try
                ' Dispatch on the selected type: XLSX goes through ExportOpenXML. The three
                ' delimited types share ExportCSV and differ only in separator: semicolon, comma,
                ' or tab (Chr(9)).
                Select Case _dicTypeExportFichier.SelectedItem.Id
                    Case dicTypeExportFichier.eTypeExportFichier.XLSX
                        Export_Ok = gri_Liste.ExportOpenXML(Fichier_Cible)

                    Case dicTypeExportFichier.eTypeExportFichier.CSV_pointvirgule
                        Export_Ok = gri_Liste.ExportCSV(Fichier_Cible, ";")

                    Case dicTypeExportFichier.eTypeExportFichier.CSV_virgule
                        Export_Ok = gri_Liste.ExportCSV(Fichier_Cible, ",")

                    Case dicTypeExportFichier.eTypeExportFichier.TXT_tab
                        Export_Ok = gri_Liste.ExportCSV(Fichier_Cible, Chr(9))

                    ' Any other type writes nothing and reports neither success nor failure.
                    Case Else
                        Export_Ok = False
                End Select

            Catch ex As Exception
                ' The failure message appears while the waiting window is still open, because that
                ' window is closed only after this Try block.
                MessageBox.Show(_oLocal.GetText(Asy.IdRes, "_#1032", "Echec à l'enregistrement du fichier") & " :" + vbCrLf + ex.Message, "ReflexClient", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Try
                ' Any exception from the close is swallowed, so the success message below is still
                ' reached.
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer) 'La fonction de fermeture de la fenètre d'attente doit passer par une délegate

            Catch
            End Try

            ' Pending window messages are processed after the close request and before the modal
            ' success box is shown.
            Application.DoEvents()

            If Export_Ok Then
                '10/02/2010 : Ajout d'un message 
                MessageBox.Show(_oLocal.GetText(Asy.IdRes, "_#1729", "Le fichier d'export a été créé avec succès."), "ReflexClient", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If
    End Sub
    '-- 09/02/2010 : Convertit le style dico en type de colonne TextBox
    Public Function Convert_IdStyle_to_ColumnType(ByVal p_Id_Style As eSchemaStyleChampListe) As eTextBoxColumnType

        ' Maps a list-field style to a grid text-box column type. Deplace, Libre and Formulaire
        ' give Text; Montant and Quantite give Decimal; Date and Date_Heure give Date;
        ' Case_a_cocher gives Boolean. The combo, radio, label and Palette styles, and any
        ' unlisted style, give String.
        Select Case p_Id_Style
            Case eSchemaStyleChampListe.Deplace, eSchemaStyleChampListe.Libre _
            , eSchemaStyleChampListe.Formulaire
                Return eTextBoxColumnType.Text                ' (VSTextbox)
            Case eSchemaStyleChampListe.Date
                Return eTextBoxColumnType.Date                   ' (Non Saisissable)
            Case eSchemaStyleChampListe.Combo_Texte _
            , eSchemaStyleChampListe.Combo_Libelle _
            , eSchemaStyleChampListe.Combo_Etendu _
            , eSchemaStyleChampListe.Combo_Standard _
            , eSchemaStyleChampListe.Bouton_Radio _
            , eSchemaStyleChampListe.Etiquette _
            , eSchemaStyleChampListe.BoutonRadio_Etendu
                Return eTextBoxColumnType.[String]                 ' (Non Saisissable)
            Case eSchemaStyleChampListe.Montant
                Return eTextBoxColumnType.[Decimal]                  ' (VSTextbox)
            Case eSchemaStyleChampListe.Quantite
                Return eTextBoxColumnType.[Decimal]                 ' (VSTextBox)
            Case eSchemaStyleChampListe.Palette
                Return eTextBoxColumnType.[String]                  ' (Non Saisissable)  
            Case eSchemaStyleChampListe.Case_a_cocher
                Return eTextBoxColumnType.[Boolean]                    ' 2 états: cochée ou pas
            Case eSchemaStyleChampListe.Date_Heure
                Return eTextBoxColumnType.Date
            Case Else                                              ' Pour tous les autres cas dans lesquels on ne peut pas mettre 
                Return eTextBoxColumnType.[String]                                 ' de TextBox 

        End Select


    End Function

    '-- 09/02/2010 : Convertit le style dico en type de colonne de filtre
    Public Function Convert_IdStyle_to_FilterColumnType(ByVal p_Id_Style As eSchemaStyleChampListe) As eFilterTextBoxColumnType

        ' Counterpart for filter columns, and the two mappings differ. Formulaire is not listed
        ' here, so it falls to String; Quantite gives String instead of Decimal; Palette gives
        ' Date instead of String. A Quantite field is therefore a Decimal grid column but a String
        ' filter column.
        Select Case p_Id_Style
            Case eSchemaStyleChampListe.Deplace, eSchemaStyleChampListe.Libre
                Return eFilterTextBoxColumnType.Text                ' (VSTextbox)
            Case eSchemaStyleChampListe.Date
                Return eFilterTextBoxColumnType.Date                   ' (Non Saisissable)
            Case eSchemaStyleChampListe.Combo_Texte _
            , eSchemaStyleChampListe.Combo_Libelle
                Return eFilterTextBoxColumnType.[String]                 ' (Non Saisissable)
            Case eSchemaStyleChampListe.Montant
                Return eFilterTextBoxColumnType.[Decimal]                  ' (VSTextbox)
            Case eSchemaStyleChampListe.Quantite
                Return eFilterTextBoxColumnType.[String]
            Case eSchemaStyleChampListe.Palette
                Return eFilterTextBoxColumnType.Date
            Case eSchemaStyleChampListe.Case_a_cocher
                Return eFilterTextBoxColumnType.[Boolean]                    ' (Case à cocher)
            Case eSchemaStyleChampListe.Combo_Etendu _
            , eSchemaStyleChampListe.Combo_Standard _
            , eSchemaStyleChampListe.Bouton_Radio _
            , eSchemaStyleChampListe.BoutonRadio_Etendu
                Return eFilterTextBoxColumnType.[String]
            Case eSchemaStyleChampListe.Etiquette
                Return eFilterTextBoxColumnType.[String]
            Case eSchemaStyleChampListe.Date_Heure
                Return eFilterTextBoxColumnType.Date
            Case Else                                              ' Pour tous les autres cas dans lesquels on ne peut pas mettre 
                Return eFilterTextBoxColumnType.[String]                                  ' de TextBox 


        End Select


    End Function


    ' <summary>
    ' Export vers MS Excel par le biais de Volume Media Centre
    ' </summary>
    ' <remarks></remarks>
    Private Sub VMC_Exporter()
        ' Relay client created with the code "05". Its Connexion_Serveur,
        ' Initialiser_Nouveau_Document, Ajouter_* and Finaliser_Document calls return False on
        ' failure, and Message_Erreur is then read for the error text.
        Dim oVMCTableur As New claClientVMCTableur("05")
        Dim voData As List(Of String) = New List(Of String)

        Dim Data As String
        ' bOk gates every later sending step. The first failing step skips the rest, but the
        ' method still reaches the disconnect and the error report.
        Dim bOk As Boolean = True
        Dim sExcept As String = ""
        Dim sNomExport As String = ""

        sNomExport = _oLocal.GetText(Asy.IdRes, "_#0944", "Export %1 de la liste", "VMC")

        ' With an empty view nothing is sent and this method leaves the waiting window open. The
        ' caller's guarded close then closes it.
        If _dv_Liste.Count <> 0 Then

            'Curseur d'attente
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            'Connexion à VMC
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#1402", "Connexion à Volume Media Center"), 0)
            ' Connects on the port from the user's spreadsheet settings. On failure the window is
            ' closed, the cursor restored and the client's own error text shown. This is the only
            ' exit that does not call Deconnexion_Serveur.
            If Not oVMCTableur.Connexion_Serveur(_oBag.UserGlobalSettings.Tableur.Numero_Port) Then
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                sExcept = oVMCTableur.Message_Erreur
                MsgBox(sExcept, MsgBoxStyle.Critical, sNomExport)
                Exit Sub
            End If

            'Version de VMC compatible ?
            If Not (oVMCTableur.Version_VMC_Compatible) Then
                oVMCTableur.Deconnexion_Serveur()
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                sExcept = _oLocal.GetText(Asy.IdRes, "_#1403", "Votre version de VMC est trop ancienne")
                ' A Version_VMC of "?" is left out of the message; any other value is appended in
                ' parentheses after the resource text.
                If oVMCTableur.Version_VMC <> "?" Then
                    sExcept = sExcept & " (" & oVMCTableur.Version_VMC & ")"
                End If
                sExcept = sExcept & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#1404", "Veuillez mettre à jour Volume Media Center.")
                MessageBox.Show(Me, sExcept, sNomExport, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Exit Sub
            End If

            ' Regarder si demande annulation ?
            If _frmAttente.ArretDemande = True Then
                oVMCTableur.Deconnexion_Serveur()
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            End If

            '*********** FICHIER MODELE *************
            'Initialiser un nv document en utilisant un fichier modele(egalement fichier de lock)
            'Et aussi récupérer la version "Client"
            '*****************************************
            _Phase_Tableur = "Starting VMC Export"

            ' From here on _Phase_Tableur names the current step for the failure report. The title
            ' row is still reported as "Starting VMC Export", because the phase is not changed
            ' before it.
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#1405", "Transfert du modèle"), 50)
            ' An initialisation failure disconnects and shows a communication message instead of
            ' the phase-based report used for the later steps.
            If Not oVMCTableur.Initialiser_Nouveau_Document() Then
                oVMCTableur.Deconnexion_Serveur()
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                sExcept = _oLocal.GetText(Asy.IdRes, "_#1406", "Communication impossible avec Volume Media Center.") & vbCrLf & _
                          _oLocal.GetText(Asy.IdRes, "_#1407", "Veuillez réessayer dans quelques instants.")
                MsgBox(sExcept, MsgBoxStyle.Critical, sNomExport)
                Exit Sub
            End If

            ' Envoi la 1ère ligne (titre)
            If bOk Then
                ' The title row is the grid caption, which Grille_Exporter_Tableur sets to
                ' _Nom_Liste before calling this method.
                If Not oVMCTableur.Ajouter_Ligne_Titre(Me.gri_Liste.CaptionText) Then
                    bOk = False
                End If
            End If


            'Envoi des libellés de colonnes
            If bOk Then
                _Phase_Tableur = "Column Headers"
                ' Headers come from gri_Liste.ExportVMCColumns and are sent one per call. The loop
                ' stops at the first rejected header.
                voData = gri_Liste.ExportVMCColumns
                For Each Data In voData
                    If Not oVMCTableur.Ajouter_Entete_Colonne(Data) Then
                        bOk = False
                        Exit For
                    End If
                Next
            End If

            'Informer qu'après ce sera les données
            If bOk Then
                _Phase_Tableur = "Type Of Rows"
                ' Sent once, after all headers and before any data row, matching the order of the
                ' steps here.
                If Not oVMCTableur.Ajouter_Type_Ligne_Detail() Then
                    bOk = False
                End If
            End If

            'Envoi de chaque ligne de données
            If bOk Then
                _Phase_Tableur = "Data Cell Filling"

                'Récupérer les données à envoyer
                voData = gri_Liste.ExportVMCData

                'Par ligne 
                For Each Data In voData
                    ' Each string from ExportVMCData is sent in one detail call. A rejected row
                    ' stops the remaining rows.
                    If Not oVMCTableur.Ajouter_Donnees_Detail(Data) Then
                        bOk = False
                        Exit For
                    End If
                Next
            End If

            ' Ici en V1 on ne changera pas "Données à la date du jj/mm/aa" car vmc ne récupérera pas l'info
            ' dans le "libre avant" de la liste source qui ne sera pas transmis à Vmc

            'Finaliser
            If bOk Then
                _Phase_Tableur = "End Of Document"
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#1408", "Export Excel par Volume Media Center"), 60)
                ' Progress is updated before finalising, which is the last step that can set bOk
                ' to False.
                If Not oVMCTableur.Finaliser_Document() Then
                    bOk = False
                End If
            End If

            ' Disconnects whether or not the steps succeeded, before the window is closed and any
            ' error is shown.
            oVMCTableur.Deconnexion_Serveur()

            ' Message d'erreur si pas Ok
            '--------------------------
            Try
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
            Catch
            End Try
            System.Windows.Forms.Cursor.Current = Cursors.Default

            If bOk = False Then
                ' The report names the last phase reached and appends the client's error text. A
                ' failure while sending rows, for example, gives "Internal Error : Export VMC
                ' -->Data Cell Filling" followed by Message_Erreur.
                sExcept = "Internal Error : Export VMC -->" & _Phase_Tableur
                sExcept = sExcept & vbCrLf & oVMCTableur.Message_Erreur
                MsgBox(sExcept, MsgBoxStyle.Critical, sNomExport)
            End If

        End If

    End Sub

    '-- Créer la configuration de la grille avant l'impression
    Private Sub Grille_Configurer_impression()
        ' Copies the page-break and total options onto gri_Liste, then calls InitPrint to apply
        ' them to the grid. Both the print and preview menus call this before _oWinPrint starts.
        Dim GridToPrint As VSDataGrid

        GridToPrint = Me.gri_Liste

        'T0220 VMC 1367 Edition: sous totaux...
        If Me.chk_PageBreak.Checked Then
            ' With page breaks on, the grid breaks on the column named by the selected value of
            ' cbo_PageBreak, and subtotals follow chk_BreakSumPrinted.
            GridToPrint.BreakMappingName = CStr(Me.cbo_PageBreak.SelectedValueMember)
            GridToPrint.BreakSumPrinted = Me.chk_BreakSumPrinted.Checked
        Else
            '24/04/2008 - Lorsque le saut de page et le sous-total sont décochés - 
            'VSDataGrid.Print attend un nom de colonne et non Nothing.
            GridToPrint.BreakMappingName = ""
            GridToPrint.BreakSumPrinted = False
        End If

        ' The grand total follows its own check box, whatever the page-break setting.
        GridToPrint.ReportSumPrinted = Me.chk_ReportSumPrinted.Checked

        '#0718 (Sous-total), #0719 (Total général)
        GridToPrint.BreakSumText = _oLocal.GetText(Asy.IdRes, "_#0718", "Sous-total")
        GridToPrint.ReportSumText = _oLocal.GetText(Asy.IdRes, "_#0719", "Total général")
        '---- Positionner la config. avant impression sur la grille
        GridToPrint.InitPrint()
        GridToPrint = Nothing

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' PrintDocument raises this once per page while e.HasMorePages is True. Each page resets
        ' scale and margins and prints the footer. The scale is then fitted using the grid's total
        ' column width and row height, and the title is printed.
        Me._oWinPrint.NewPage()
        Me._oWinPrint.Reinitialiser_Echelle_et_Marges(e)
        Me._oWinPrint.Imprimer_bas_page(e, False)

        'Ajuster l'échelle pour que toutes les colonnes soient visibles
        Me._oWinPrint.Ajuster_Echelle_Impression(e, Me.gri_Liste.AllColumnsWidth, Me.gri_Liste.AllRowsHeight)

        Me._oWinPrint.Imprimer_Titre(e, Me.Text)
        'Sur ces pages speciales, pas de paragraphe, pas de texte scolling
        'Mais le bas de page est toujours imprimé.

        'VSDataGrid/PrintPage
        If Me._oWinPrint.Paragraph = 0 Then
            ' While the paragraph counter is 0, the grid prints its next page at the scale just
            ' computed.
            Me.gri_Liste.PrintPage(e, Me._oWinPrint.PrintScale)

            'VSDataGrid/PrintPage
            If e.HasMorePages = False Then
                ' Once no more grid pages are pending, the next paragraph begins and the print
                ' position moves 24 units below the last Y the grid printed.
                Me._oWinPrint.NextParagraph()
                Me._oWinPrint.Y = Me.gri_Liste.CurrentYPrint + 24
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each RightButton2Click clears its selection box, re-lays out the reset buttons and requests
    ''' a recalculation. The ten handlers differ only in which box they clear.
    ''' </summary>
    Private Sub btn_RazSelect0_Click() Handles txt_Select0.RightButton2Click
        Me.txt_Select0.BoxText = ""
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub btn_RazSelect1_Click() Handles txt_Select1.RightButton2Click
        Me.txt_Select1.BoxText = ""
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub btn_RazSelect2_Click() Handles txt_Select2.RightButton2Click
        Me.txt_Select2.BoxText = ""
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub btn_RazSelect3_Click() Handles txt_Select3.RightButton2Click
        Me.txt_Select3.BoxText = ""
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub btn_RazSelect4_Click() Handles txt_Select4.RightButton2Click
        Me.txt_Select4.BoxText = ""
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub btn_RazSelect5_Click() Handles txt_Select5.RightButton2Click
        Me.txt_Select5.BoxText = ""
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub btn_RazSelect6_Click() Handles txt_Select6.RightButton2Click
        Me.txt_Select6.BoxText = ""
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub btn_RazSelect7_Click() Handles txt_Select7.RightButton2Click
        Me.txt_Select7.BoxText = ""
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub btn_RazSelect8_Click() Handles txt_Select8.RightButton2Click
        Me.txt_Select8.BoxText = ""
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub btn_RazSelect9_Click() Handles txt_Select9.RightButton2Click
        Me.txt_Select9.BoxText = ""
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    ''' <summary>
    ''' The right button of selection box N opens the value picker for index N, so each index here
    ''' must match its box (0 to 9).
    ''' </summary>
    Private Sub txt_Select0_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select0.RightButtonClick
        Me.Selection_Ouvrir_Picker_Valeur(0)
    End Sub
    Private Sub txt_Select1_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select1.RightButtonClick
        Me.Selection_Ouvrir_Picker_Valeur(1)
    End Sub
    Private Sub txt_Select2_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select2.RightButtonClick
        Me.Selection_Ouvrir_Picker_Valeur(2)
    End Sub
    Private Sub txt_Select3_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select3.RightButtonClick
        Me.Selection_Ouvrir_Picker_Valeur(3)
    End Sub
    Private Sub txt_Select4_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select4.RightButtonClick
        Me.Selection_Ouvrir_Picker_Valeur(4)
    End Sub
    Private Sub txt_Select5_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select5.RightButtonClick
        Me.Selection_Ouvrir_Picker_Valeur(5)
    End Sub
    Private Sub txt_Select6_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select6.RightButtonClick
        Me.Selection_Ouvrir_Picker_Valeur(6)
    End Sub
    Private Sub txt_Select7_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select7.RightButtonClick
        Me.Selection_Ouvrir_Picker_Valeur(7)
    End Sub
    Private Sub txt_Select8_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select8.RightButtonClick
        Me.Selection_Ouvrir_Picker_Valeur(8)
    End Sub
    Private Sub txt_Select9_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select9.RightButtonClick
        Me.Selection_Ouvrir_Picker_Valeur(9)
    End Sub
    ''' <summary>
    ''' Typed input in any selection box takes effect on validation, with the same follow-up as
    ''' clearing the box.
    ''' </summary>
    Private Sub txt_SelectX_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Select0.Validated, txt_Select1.Validated, txt_Select2.Validated, txt_Select3.Validated, txt_Select4.Validated, txt_Select5.Validated, txt_Select6.Validated, txt_Select7.Validated, txt_Select8.Validated, txt_Select9.Validated
        Me.Selection_Agencer_Btn_Raz()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    ''' <summary>
    ''' Clearing is delegated to Filtres_RAZ_Valeur with the box itself, whereas the selection boxes
    ''' above are cleared inline.
    ''' </summary>
    Private Sub btn_RazFiltre0_Click() Handles txt_Filtre0.RightButton2Click
        Me.Filtres_RAZ_Valeur(Me.txt_Filtre0)
    End Sub
    Private Sub btn_RazFiltre1_Click() Handles txt_Filtre1.RightButton2Click
        Me.Filtres_RAZ_Valeur(Me.txt_Filtre1)
    End Sub
    Private Sub btn_RazFiltre2_Click() Handles txt_Filtre2.RightButton2Click
        Me.Filtres_RAZ_Valeur(Me.txt_Filtre2)
    End Sub
    Private Sub btn_RazFiltre3_Click() Handles txt_Filtre3.RightButton2Click
        Me.Filtres_RAZ_Valeur(Me.txt_Filtre3)
    End Sub
    Private Sub btn_RazFiltre4_Click() Handles txt_Filtre4.RightButton2Click
        Me.Filtres_RAZ_Valeur(Me.txt_Filtre4)
    End Sub
    Private Sub btn_RazFiltre5_Click() Handles txt_Filtre5.RightButton2Click
        Me.Filtres_RAZ_Valeur(Me.txt_Filtre5)
    End Sub
    Private Sub btn_RazFiltre6_Click() Handles txt_Filtre6.RightButton2Click
        Me.Filtres_RAZ_Valeur(Me.txt_Filtre6)
    End Sub
    Private Sub btn_RazFiltre7_Click() Handles txt_Filtre7.RightButton2Click
        Me.Filtres_RAZ_Valeur(Me.txt_Filtre7)
    End Sub
    Private Sub btn_RazFiltre8_Click() Handles txt_Filtre8.RightButton2Click
        Me.Filtres_RAZ_Valeur(Me.txt_Filtre8)
    End Sub
    Private Sub btn_RazFiltre9_Click() Handles txt_Filtre9.RightButton2Click
        Me.Filtres_RAZ_Valeur(Me.txt_Filtre9)
    End Sub
    ''' <summary>
    ''' The left button of filter box N opens the field picker for index N, and the right button
    ''' (handlers below) opens the value picker.
    ''' </summary>
    Private Sub txt_Filtre0_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre0.LeftButtonClick
        Me.Filtres_Ouvrir_Picker_Champ(0)
    End Sub
    Private Sub txt_Filtre1_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre1.LeftButtonClick
        Me.Filtres_Ouvrir_Picker_Champ(1)
    End Sub
    Private Sub txt_Filtre2_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre2.LeftButtonClick
        Me.Filtres_Ouvrir_Picker_Champ(2)
    End Sub
    Private Sub txt_Filtre3_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre3.LeftButtonClick
        Me.Filtres_Ouvrir_Picker_Champ(3)
    End Sub
    Private Sub txt_Filtre4_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre4.LeftButtonClick
        Me.Filtres_Ouvrir_Picker_Champ(4)
    End Sub
    Private Sub txt_Filtre5_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre5.LeftButtonClick
        Me.Filtres_Ouvrir_Picker_Champ(5)
    End Sub
    Private Sub txt_Filtre6_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre6.LeftButtonClick
        Me.Filtres_Ouvrir_Picker_Champ(6)
    End Sub
    Private Sub txt_Filtre7_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre7.LeftButtonClick
        Me.Filtres_Ouvrir_Picker_Champ(7)
    End Sub
    Private Sub txt_Filtre8_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre8.LeftButtonClick
        Me.Filtres_Ouvrir_Picker_Champ(8)
    End Sub
    Private Sub txt_Filtre9_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre9.LeftButtonClick
        Me.Filtres_Ouvrir_Picker_Champ(9)
    End Sub
    Private Sub txt_Filtre0_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre0.RightButtonClick
        Me.Filtres_Ouvrir_Picker_Valeur(0)
    End Sub
    Private Sub txt_Filtre1_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre1.RightButtonClick
        Me.Filtres_Ouvrir_Picker_Valeur(1)
    End Sub
    Private Sub txt_Filtre2_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre2.RightButtonClick
        Me.Filtres_Ouvrir_Picker_Valeur(2)
    End Sub
    Private Sub txt_Filtre3_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre3.RightButtonClick
        Me.Filtres_Ouvrir_Picker_Valeur(3)
    End Sub
    Private Sub txt_Filtre4_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre4.RightButtonClick
        Me.Filtres_Ouvrir_Picker_Valeur(4)
    End Sub
    Private Sub txt_Filtre5_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre5.RightButtonClick
        Me.Filtres_Ouvrir_Picker_Valeur(5)
    End Sub
    Private Sub txt_Filtre6_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre6.RightButtonClick
        Me.Filtres_Ouvrir_Picker_Valeur(6)
    End Sub
    Private Sub txt_Filtre7_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre7.RightButtonClick
        Me.Filtres_Ouvrir_Picker_Valeur(7)
    End Sub
    Private Sub txt_Filtre8_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre8.RightButtonClick
        Me.Filtres_Ouvrir_Picker_Valeur(8)
    End Sub
    Private Sub txt_Filtre9_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre9.RightButtonClick
        Me.Filtres_Ouvrir_Picker_Valeur(9)
    End Sub
    ''' <summary>
    ''' A validated filter re-lays out the whole form, not only the reset buttons, and then requests
    ''' a recalculation.
    ''' </summary>
    Private Sub txt_FiltreX_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre0.Validated, txt_Filtre1.Validated, txt_Filtre2.Validated, txt_Filtre3.Validated, txt_Filtre4.Validated, txt_Filtre5.Validated, txt_Filtre6.Validated, txt_Filtre7.Validated, txt_Filtre8.Validated, txt_Filtre9.Validated
        Me.Formulaire_Agencer()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub rad_AxeTemporel_cbo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_AxeTemporel_cbo.CheckedChanged, rad_AxeTemporel_Plage.CheckedChanged, rad_AxeTemporel_Tout.CheckedChanged
        ' Changes are ignored until _FormulaireCharge is True. Setting these controls while it is
        ' False re-lays out nothing and requests no recalculation.
        If Me._FormulaireCharge = False Then Exit Sub
        Selection_Agencer_Picker_AxeTemporel()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub cbo_Periode_x_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_AxeTemporel_Periode.SelectedIndexChanged
        If Me._FormulaireCharge = False Then Exit Sub
        Selection_Agencer_Picker_AxeTemporel()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub upd_FiltreNbPeriodes_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles upd_AxeTemporel_NbPeriodes.ValueChanged
        If Me._FormulaireCharge = False Then Exit Sub
        Selection_Agencer_Picker_AxeTemporel()
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub trk_Opport_Probabilite_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trk_Opport_Probabilite.ValueChanged
        ' The label shows the value rounded down to a multiple of 5 by integer division: 37 \ 5 =
        ' 7, 7 * 5 = 35, shown as "35 %". The label updates even before _FormulaireCharge is set,
        ' but the recalculation waits for it.
        Me.lbl_Opport_Probabilite.Text = ((Me.trk_Opport_Probabilite.Value \ 5) * 5).ToString & " %"
        If Me._FormulaireCharge = True Then Me.Formulaire_Demande_Recalcul()
    End Sub
    ''' <summary>
    ''' Each sort combo re-lays out the sort options for its level (0 to 2) before requesting a
    ''' recalculation.
    ''' </summary>
    Private Sub cbo_Sort0_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_sort0.SelectedIndexChanged
        If Me._FormulaireCharge = False Then Exit Sub
        Options_Agencer_Sort(0)
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub cbo_Sort1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_sort1.SelectedIndexChanged
        If Me._FormulaireCharge = False Then Exit Sub
        Options_Agencer_Sort(1)
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub cbo_Sort2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_sort2.SelectedIndexChanged
        If Me._FormulaireCharge = False Then Exit Sub
        Options_Agencer_Sort(2)
        Me.Formulaire_Demande_Recalcul()
    End Sub
    ''' <summary>
    ''' Page-break changes re-lay out the print options and request a recalculation. Unlike the sort
    ''' and time-axis handlers, the print-option handlers do not check _FormulaireCharge.
    ''' </summary>
    Private Sub chk_PageBreak_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_PageBreak.CheckedChanged
        Me.Options_Agencer_Impression()
        Me.Formulaire_Demande_Recalcul()
    End Sub

    Private Sub chk_X_SUM_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_BreakSumPrinted.CheckedChanged, chk_ReportSumPrinted.CheckedChanged
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub cbo_PageBreak_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_PageBreak.SelectedIndexChanged
        Me.Formulaire_Demande_Recalcul()
    End Sub
    Private Sub rad_SortAscX_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_SortAsc1.CheckedChanged, rad_SortAsc2.CheckedChanged, rad_SortAsc0.CheckedChanged
        Me.Formulaire_Demande_Recalcul()
    End Sub

    Private Sub chk_ActiverPublipostage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_ActiverPublipostage.CheckedChanged

    End Sub
    Private Sub txt_ModelePublipostage_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_ModelePublipostage.RightButtonClick

    End Sub
    Private Sub btn_Publi1Word_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Publi_1Word.Click
    End Sub
    Private Sub btn_Publi2Word_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Publi_2Word.Click, btn_Publi_4Word.Click
    End Sub
    Private Sub btn_Publi3ActualiserSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Publi_3Actualiser.Click
    End Sub

    Private Sub mnu_Nouveau_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Nouveau.Click
        Me.Document_Nouveau()
    End Sub
    Private Sub mnu_Ouvrir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Ouvrir.Click
        Me.Action_Ouvrir_Fichier()
    End Sub
    Private Sub mnu_Enregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Enregistrer.Click
        ' Save passes True to Base_Enregistrer; Save As goes through Base_Enregistrer_Sous
        ' instead.
        Me.Base_Enregistrer(True)
    End Sub
    Private Sub mnu_EnregistrerSous_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_EnregistrerSous.Click
        Me.Base_Enregistrer_Sous()
    End Sub
    Private Sub mnu_Renommer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Renommer.Click
        Me.Document_Renommer()
    End Sub
    Private Sub mnu_Imprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Imprimer.Click
        ' Printing and preview first rebuild the grid when _RecalculerListe is set, then configure
        ' the grid for printing. Without these steps the output could show stale data or an old
        ' page-break setup.
        If _RecalculerListe Then Grille_Charger(False)
        '05/02/2011 - Windows 7 : Il faut tout de même forcer l'impression si c'est la toute 1ere impression
        Me.Grille_Configurer_impression()
        Me._oWinPrint.Impression_Directe()
    End Sub
    Private Sub mnu_Apercu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Apercu.Click

        If _RecalculerListe Then
            Grille_Charger(False)
        End If

        Me.Grille_Configurer_impression()
        Me._oWinPrint.Ouvrir_Apercu()
    End Sub
    Private Sub mnu_ConfigImpression_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ConfigImpression.Click
        Me._oWinPrint.Configurer_Impression()
    End Sub
    Private Sub mnu_ExportExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ExportTableur.Click

        ' The spreadsheet menu passes the Id of the currently selected file-export type and
        ' Nothing to Grille_Exporter.
        Me.Grille_Exporter(_dicTypeExportFichier.SelectedItem.Id, Nothing)
    End Sub

    Private Sub mnu_Quitter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Quitter.Click
        Me.Close()
    End Sub

End Class
