' Drives preview and printing of a PrintDocument, and supplies the drawing helpers that the
' document's PrintPage handlers call to lay out each page. Each entry point (preview, print
' dialog, preferences dialog) checks the printer, copies the stored page settings into the
' document, resets the paragraph and page counters and the vertical cursor, then lets the document
' print, so the handlers always begin from the first paragraph. The helpers share a cursor, cached
' margin bounds, a scale factor and one StringFormat. A handler is therefore expected, on each
' page, to reset scale and margins, draw the header, lines and footer, and advance the counters
' with NewPage and NextParagraph. A rich text buffer can also be built up from RTF and plain text
' and printed in one call.
Imports CalreVo.Controls
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports CalreVo.Kernel

''' <summary>
''' Classe utilitaire contenant les objets et méthodes nécessaires au lancement et à la gestion de l'impression
''' </summary>
Public Class claWinPrint

   ''' <summary>
   ''' Holds margins and orientation between print runs; each preview or print copies a clone of it
   ''' into the document rather than handing over this object.
   ''' </summary>
   Private _PageSettings As New PageSettings
   Private _PrintDocument As PrintDocument

   ''' <summary>
   ''' Index of the next paragraph to print, which lets the print handlers resume where the previous
   ''' page stopped; every preview or print start resets it to 0.
   ''' </summary>
   Private _Paragraph As Integer = 0
   ''' <summary>
   ''' Pages produced so far through NewPage; the preview reads it as the page count and the footer
   ''' prints it.
   ''' </summary>
   Private _PageNum As Integer = 0

   ''' <summary>
   ''' Drawing cursor in page units; Imprimer_Ligne and Imprimer_Trait draw at _Y and move it down,
   ''' and it returns to the top margin when a page overflows.
   ''' </summary>
   Private _X As Integer = 0
   Private _Y As Integer = 0

   Private _StringFormat As New StringFormat    ' Objet utilisé pour mettre en page un texte à imprimer
   Private _oRichTextBox As VSRichTextBox
   Private _Rtf_Font As Font

   Private _frmPreview As frmPrintPreview

   ''' <summary>
   ''' Scale last applied by Ajuster_Echelle_Impression; it never goes above 1, because objects are
   ''' only shrunk.
   ''' </summary>
   Private _PrintScale As Single = 1.0!
   ''' <summary>
   ''' Empty until Reinitialiser_Echelle_et_Marges runs; the drawing helpers treat a zero width as
   ''' unset and take the current page's margin bounds instead.
   ''' </summary>
   Private _MarginBounds As Rectangle = New Rectangle(0, 0, 0, 0)
   Private _PrintAdjustment As ePrintAdjustment = ePrintAdjustment.Width
   Private _AdjustmentVisible As Boolean = False

   Public Sub New(ByVal p_PrintDocument As PrintDocument)

      _PrintDocument = p_PrintDocument

      ' Margins use hundredths of an inch. The print cursor always starts at the top-left margin.
      ' They are read from the Margins object itself: without any printer installed, reading them
      ' back from the page settings throws (Mono).
      Dim oMarges As New Printing.Margins(50, 50, 75, 100)
      _PageSettings.Margins = oMarges
      _X = oMarges.Left
      _Y = oMarges.Top

   End Sub

   ''' <summary>
   ''' Assigning new settings also moves the cursor to the new top-left margin.
   ''' </summary>
   Public Property PageSettings() As PageSettings
      Get
         Return (_PageSettings)
      End Get
      Set(ByVal Value As PageSettings)
         _PageSettings = Value
         _X = _PageSettings.Margins.Left
         _Y = _PageSettings.Margins.Top
      End Set
   End Property

   Public Property Paragraph() As Integer
      Get
         Return (_Paragraph)
      End Get
      Set(ByVal Value As Integer)
         _Paragraph = Value
      End Set
   End Property

   Public Property PageNum() As Integer
      Get
         Return (_PageNum)
      End Get
      Set(ByVal Value As Integer)
         _PageNum = Value
      End Set
   End Property

   Public Property X() As Integer
      Get
         Return (_X)
      End Get
      Set(ByVal Value As Integer)
         _X = Value
      End Set
   End Property

   Public Property Y() As Integer
      Get
         Return (_Y)
      End Get
      Set(ByVal Value As Integer)
         _Y = Value
      End Set
   End Property

   Public ReadOnly Property PrintScale() As Single
      Get
         Return (_PrintScale)
      End Get
   End Property

   Public ReadOnly Property MarginBounds() As Rectangle
      Get
         Return (_MarginBounds)
      End Get
   End Property

   Public Property PrintAdjustment() As ePrintAdjustment
      Get
         Return (_PrintAdjustment)
      End Get
      Set(ByVal Value As ePrintAdjustment)
         _PrintAdjustment = Value
      End Set
   End Property

   Public Property AdjustmentVisible() As Boolean
      Get
         Return (_AdjustmentVisible)
      End Get
      Set(ByVal Value As Boolean)
         _AdjustmentVisible = Value
      End Set
   End Property

   '*******************************************************************************
   '* Ouvrir_Apercu
   '*******************************************************************************
   Public Sub Ouvrir_Apercu()
      ' Déclencher un aperçu avant impression (l'appel à ShowDialog
      ' n'est pas bloquant, mais devant le comportement naturel d'un PrintPreviewDialog,
      ' en mode modal)

      If Not _PrintDocument.PrinterSettings.IsValid Then
         ' Every entry point stops with a message if the default printer is not valid, before any
         ' counter is reset.
         MsgBox(g_Local.GetText(Asy.IdRes, "_#2021", "L'imprimante par défaut n'est pas valide."))
         Return
      End If

      Try
         _frmPreview = New frmPrintPreview
      Catch ex As Exception
         MsgBox(ex.Message, MsgBoxStyle.Information, "")
         Return
      End Try

      ' The preview form calls back here to restart the layout before it re-renders, and to learn
      ' how many pages the last render produced.
      AddHandler _frmPreview.OnReBuild, AddressOf Apercu_OnRebuild
      AddHandler _frmPreview.GetPageCount, AddressOf Apercu_GetPageCount

      With _frmPreview

         Try
            ' The document receives a clone, so changes made in the preview only reach
            ' _PageSettings through the copy-back after the dialog closes.
            _PrintDocument.DefaultPageSettings = _PageSettings.Clone
            ' The counters and the vertical cursor restart so that the print handlers begin from
            ' the first paragraph and page.
            _Paragraph = 0
            _PageNum = 0
            _Y = _PageSettings.Margins.Top

            .AdjustmentVisible = _AdjustmentVisible
            .PrintAdjustment = _PrintAdjustment

            .Formulaire_Configurer(_PrintDocument)

            .ShowDialog()

            ' Only orientation and margins are read back from the document; the other settings
            ' keep their stored values.
            _PageSettings.Landscape = _PrintDocument.DefaultPageSettings.Landscape
            _PageSettings.Margins = _PrintDocument.DefaultPageSettings.Margins

            _PrintAdjustment = .PrintAdjustment

         Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "")
         Finally
            ' Handlers are detached even when the dialog failed, so the disposed form keeps no
            ' reference to this object; errors while detaching are ignored.
            Try
               RemoveHandler _frmPreview.OnReBuild, AddressOf Apercu_OnRebuild
               RemoveHandler _frmPreview.GetPageCount, AddressOf Apercu_GetPageCount
            Catch
            End Try
            .Dispose()
         End Try

      End With

   End Sub

   ''' <summary>
   ''' Only meaningful during a preview, since it reads the adjustment from _frmPreview.
   ''' </summary>
   Public Sub Apercu_OnRebuild()
      ' Réinitialiser les propriétés pour recalculer
      ' tout le document depuis le début
      _Paragraph = 0
      _PageNum = 0
      _Y = _PageSettings.Margins.Top
      _PrintAdjustment = _frmPreview.PrintAdjustment
   End Sub

   ''' <summary>
   ''' Reports the count accumulated by NewPage during the last render, so a handler that never
   ''' calls NewPage yields 0.
   ''' </summary>
   Public Sub Apercu_GetPageCount(ByRef PageCount As Integer)
      PageCount = _PageNum
   End Sub

   Public Sub Impression_Directe()

      If Not _PrintDocument.PrinterSettings.IsValid Then
         MsgBox(g_Local.GetText(Asy.IdRes, "_#2021", "L'imprimante par défaut n'est pas valide."))
         Return
      End If

      Dim oFrm As PrintDialog
      Try
         oFrm = New PrintDialog
      Catch ex As Exception
         MsgBox(ex.Message, MsgBoxStyle.Information, "")
         Return
      End Try

      Dim Result As DialogResult

      With oFrm
         Try
            _PrintDocument.DefaultPageSettings = _PageSettings.Clone
            _Paragraph = 0
            _PageNum = 0
            _Y = _PageSettings.Margins.Top

            .Document = _PrintDocument
            Result = .ShowDialog
         Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "")
            .Dispose()
            Return
         End Try
         ' The dialog is disposed before printing; the printer chosen in it reaches the print
         ' through the document it was given.
         .Dispose()
      End With

      ' Cancelling the dialog prints nothing.
      If Result = Windows.Forms.DialogResult.OK Then
         Try
            _PrintDocument.Print()
         Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "")
         End Try
      End If

   End Sub

   Public Sub Impression_Directe_Preferences()

      If Not _PrintDocument.PrinterSettings.IsValid Then
         MsgBox(g_Local.GetText(Asy.IdRes, "_#2021", "L'imprimante par défaut n'est pas valide."))
         Return
      End If

      Dim oFrm As frmDialogImprimer
      Try
         oFrm = New frmDialogImprimer
      Catch ex As Exception
         MsgBox(ex.Message, MsgBoxStyle.Information, "")
         Return
      End Try

      Dim Result As DialogResult

      With oFrm
         Try
            ' _Y is not reset here; it is reset only after the user accepts, just before printing.
            _Paragraph = 0
            _PageNum = 0

            .PageSettings = _PageSettings
            ' The dialog starts from the user's stored orientation and adjustment rather than from
            ' the values last used in this object.
            .PageSettings.Landscape = g_WinUser.Pref_Impression_Paysage
            .PrintAdjustment = g_WinUser.Pref_Impression_Ajustement

            .Formulaire_Configurer(_PrintDocument)

            Result = .ShowDialog
         Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "")
            .Dispose()
            Return
         End Try
         .Dispose()

         If Result = Windows.Forms.DialogResult.OK Then

            _PageSettings = .PageSettings
            _PrintAdjustment = .PrintAdjustment

            ' The accepted choices are saved back as the user's preferences for the next call.
            g_WinUser.Pref_Impression_Paysage = _PageSettings.Landscape
            g_WinUser.Pref_Impression_Ajustement = _PrintAdjustment

            _PrintDocument.DefaultPageSettings = _PageSettings.Clone
            _Y = _PageSettings.Margins.Top

            Try
               _PrintDocument.Print()
            Catch ex As Exception
               MsgBox(ex.Message, MsgBoxStyle.Information, "")
            End Try
         End If
      End With

   End Sub

   Public Sub Configurer_Impression()

      Dim oFrm As New PageSetupDialog
      ' A clone is edited, so a cancelled dialog leaves _PageSettings untouched.
      oFrm.PageSettings = PageSettings.Clone

      oFrm.PageSettings.Margins = PrinterUnitConvert.Convert(oFrm.PageSettings.Margins, PrinterUnit.ThousandthsOfAnInch, PrinterUnit.HundredthsOfAMillimeter)

      Try
         If oFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The field is set directly rather than through the property, so X and Y stay where
            ' they were; the next preview or print resets Y from the new margins.
            _PageSettings = oFrm.PageSettings.Clone
         End If
      Catch ex As Exception
         MsgBox(ex.Message, MsgBoxStyle.Information, "")
      Finally
         oFrm.Dispose()
         oFrm = Nothing
      End Try

   End Sub

   ''' <summary>
   ''' The print handlers call this at each new page; the counter is what the preview and the footer
   ''' report.
   ''' </summary>
   Public Sub NewPage()
      _PageNum += 1
   End Sub

   Public Sub NextParagraph()
      _Paragraph += 1
   End Sub

   Public Sub Ajuster_Echelle_Impression(ByRef e As PrintPageEventArgs, p_Grid As VSDataGrid)
      Me.Ajuster_Echelle_Impression(e, p_Grid.AllColumnsWidth, p_Grid.AllRowsHeight)
   End Sub

   ''' <summary>
   ''' Worked example in Width mode: a margin width of 750 and an object width of 1500 give 750/1500
   ''' = 0.5, so the page is drawn at half size. In Page mode, a margin height of 1000 and an object
   ''' height of 4000 give 0.25, and the smaller ratio is kept so the whole object fits. A zero
   ''' object size gives an infinite or undefined ratio, which fails the test below and leaves the
   ''' scale at 1.
   ''' </summary>
   Public Sub Ajuster_Echelle_Impression(ByRef e As PrintPageEventArgs, p_ObjectWidth As Integer, p_ObjectHeight As Integer)
      ' Cette méthode est à appeler pour chaque page, surtout si on imprime un objet de grande taille
      ' On restitue au début d'une page une échelle qui définit l'ajustement,
      ' et dès que l'objet est imprimé, c'est à dire au début de la page suivante
      ' on rétablit une échelle à 100%

      Reinitialiser_Echelle_et_Marges(e)

      ' Any other adjustment value keeps the scale of 1 set by the reset.
      If _PrintAdjustment = ePrintAdjustment.Page Then
         _PrintScale = CSng(Math.Min(e.MarginBounds.Width / p_ObjectWidth, e.MarginBounds.Height / p_ObjectHeight))
      ElseIf _PrintAdjustment = ePrintAdjustment.Width Then
         _PrintScale = CSng(e.MarginBounds.Width / p_ObjectWidth)
      End If

      ' Ratios above 1 are dropped, so small objects print at natural size rather than enlarged.
      If _PrintScale < 1.0! Then
         e.Graphics.ScaleTransform(_PrintScale, _PrintScale)
      Else
         _PrintScale = 1.0!
      End If

   End Sub

   ''' <summary>
   ''' Undoes any scaling left from the previous page and caches this page's margin bounds for the
   ''' other helpers.
   ''' </summary>
   Public Sub Reinitialiser_Echelle_et_Marges(ByRef e As PrintPageEventArgs)

      ' Réinitialiser l'échelle d'impression à 100 % sur la page qui va suivre
      e.Graphics.ResetTransform()
      _MarginBounds = e.MarginBounds
      _PrintScale = 1.0!

   End Sub

   ''' <summary>
   ''' Draws centred at the top of the margin area without moving _Y, so the caller must place the
   ''' content that follows below the title itself.
   ''' </summary>
   Public Sub Imprimer_Titre(ByRef e As PrintPageEventArgs, p_Titre As String)

      Dim oBrush As New SolidBrush(Color.Black)
      Dim oFont As New Font("Arial", 14, FontStyle.Bold)

      If _MarginBounds.Width = 0 Then
         _MarginBounds = e.MarginBounds
      End If

      With _StringFormat
         .Alignment = StringAlignment.Center
         .LineAlignment = StringAlignment.Near
         .Trimming = StringTrimming.Character
      End With

      e.Graphics.DrawString(p_Titre, oFont, oBrush, _MarginBounds, _StringFormat)

   End Sub

   Public Sub Imprimer_Annule(ByRef e As PrintPageEventArgs)

      Dim rt As Rectangle = New Rectangle

      Dim oBrush As New SolidBrush(Color.Black)
      Dim oFont As New Font("Arial", 20, FontStyle.Bold)
      Dim Annule As String = g_Local.GetText(Asy.IdRes, "_#0281", "ANNULE")

      If _MarginBounds.Width = 0 Then
         _MarginBounds = e.MarginBounds
      End If

      rt.X = _MarginBounds.X
      ' Raised 6 units above the top margin and right-aligned, so the word sits in the top-right
      ' corner.
      rt.Y = _MarginBounds.Y - 6
      rt.Size = _MarginBounds.Size

      With _StringFormat
         .Alignment = StringAlignment.Far
         .LineAlignment = StringAlignment.Near
         .Trimming = StringTrimming.Character
      End With

      e.Graphics.DrawString(Annule, oFont, oBrush, rt, _StringFormat)

   End Sub

   Public Sub Imprimer_Trait(ByRef e As PrintPageEventArgs)
      Dim oPen As New Pen(Color.Black, 2)
      If _MarginBounds.Width = 0 Then
         _MarginBounds = e.MarginBounds
      End If
      ' Drawn across the full margin width at the cursor, which then moves down 5 units.
      e.Graphics.DrawLine(oPen, _MarginBounds.Left, _Y, _MarginBounds.Right, _Y)
      oPen.Dispose()
      _Y += 5
   End Sub

   Public Sub Imprimer_haut_page(ByRef e As PrintPageEventArgs, ByVal p_Texte_Gauche As String, ByVal p_Texte_Droite As String)

      Dim oBrush As New Drawing.SolidBrush(Drawing.Color.Black)
      Dim oFont As New Font("Times New Roman", 8)
      Dim rt As Rectangle
      Dim texte As String

      If _MarginBounds.Width = 0 Then
         _MarginBounds = e.MarginBounds
      End If

      ' The left text gets two-thirds of the width on one line just above the top margin. For a
      ' width of 750 that is 750\3*2 = 500 units, and the right text gets the remaining 250 units
      ' starting at Left+500.
      rt = New Rectangle(_MarginBounds.Left, _MarginBounds.Top - oFont.Height, (_MarginBounds.Width \ 3) * 2, oFont.Height)

      With _StringFormat
         .Alignment = StringAlignment.Near
         .LineAlignment = StringAlignment.Near
         .Trimming = StringTrimming.EllipsisWord
      End With

      texte = p_Texte_Gauche
      ' Empty text is skipped; the Length check needs a non-null string.
      If texte.Length > 0 Then
         e.Graphics.DrawString(texte, oFont, oBrush, rt, _StringFormat)
      End If

      rt = New Rectangle(_MarginBounds.Left + (_MarginBounds.Width \ 3) * 2, _MarginBounds.Top - oFont.Height, _MarginBounds.Width \ 3, oFont.Height)

      With _StringFormat
         .Alignment = StringAlignment.Far
         .LineAlignment = StringAlignment.Near
         .Trimming = StringTrimming.EllipsisCharacter
      End With

      texte = p_Texte_Droite
      If texte.Length > 0 Then
         e.Graphics.DrawString(texte, oFont, oBrush, rt, _StringFormat)
      End If

   End Sub

   Public Sub Imprimer_bas_page(ByRef e As PrintPageEventArgs, Optional ByVal p_ImprimerNumPage As Boolean = False)

      Dim oBrush As New Drawing.SolidBrush(Drawing.Color.Black)
      Dim oFont As New Font("Times New Roman", 8)
      Dim rt As Rectangle
      Dim texte As String

      If _MarginBounds.Width = 0 Then
         _MarginBounds = e.MarginBounds
      End If

      rt = New Rectangle(_MarginBounds.Left, _MarginBounds.Bottom + 10, _MarginBounds.Width, oFont.Height)

      With _StringFormat
         .Alignment = StringAlignment.Near
         .LineAlignment = StringAlignment.Near
         .Trimming = StringTrimming.EllipsisWord
      End With

      texte = "TelviRia  -  ReflexClient"

      e.Graphics.DrawString(texte, oFont, oBrush, rt, _StringFormat)

      With _StringFormat
         .Alignment = StringAlignment.Far
         .LineAlignment = StringAlignment.Near
         .Trimming = StringTrimming.EllipsisCharacter
      End With

      texte = Today.ToShortDateString
      ' The page number is whatever _PageNum holds, so the handler must call NewPage before
      ' drawing the footer; the number is omitted while the count is 0.
      If p_ImprimerNumPage AndAlso _PageNum > 0 Then
         texte += "  -  " & g_Local.GetText(Asy.IdRes, "_#0603", "Page") & " " & _PageNum.ToString
      End If
      e.Graphics.DrawString(texte, oFont, oBrush, rt, _StringFormat)

   End Sub

   Public Sub Imprimer_Ligne(ByRef e As PrintPageEventArgs, ByVal p_Texte As String, Optional p_FontHeight As Single = 9)

      Dim oBrush As New SolidBrush(Color.Black)
      Dim oFont As New Font("Times New Roman", p_FontHeight)
      Dim rt As Rectangle = New Rectangle

      If _MarginBounds.Width = 0 Then
         _MarginBounds = e.MarginBounds
      End If

      ' When the line does not fit, nothing is drawn and _Paragraph is not advanced: the handler
      ' requests another page and must send the same line again on it.
      If _Y + oFont.Height > _MarginBounds.Bottom Then
         e.HasMorePages = True
         _Y = _MarginBounds.Top
         oFont.Dispose()
         oBrush.Dispose()
         Exit Sub
      End If

      With _StringFormat
         .Alignment = StringAlignment.Near
         .LineAlignment = StringAlignment.Near
         .Trimming = StringTrimming.EllipsisCharacter
      End With

      rt.X = _X
      rt.Y = _Y
      rt.Width = _MarginBounds.Width
      ' The layout box runs from the cursor down to the bottom margin, so long text can wrap over
      ' several lines.
      rt.Height = _MarginBounds.Bottom - rt.Y

      e.Graphics.DrawString(p_Texte, oFont, oBrush, rt, _StringFormat)

      ' The cursor moves by the wrapped height and never by less than one line. With a font height
      ' of 14 and text measuring 41.3 high, _Y grows by 42.
      _Y += Math.Max(oFont.Height, CInt(Math.Ceiling(e.Graphics.MeasureString(p_Texte, oFont, New SizeF(rt.Width, rt.Height), _StringFormat).Height)))
      _Paragraph += 1

      oFont.Dispose()
      oBrush.Dispose()

   End Sub

   Public Sub Nouveau_Rtf(ByVal p_Rtf As String)

      _oRichTextBox = New VSRichTextBox
      ' The box's default font is kept before the RTF is loaded, so later insertions can reset the
      ' selection to it.
      _Rtf_Font = _oRichTextBox.Font
      _oRichTextBox.Rtf = p_Rtf

   End Sub

   Public Sub Inserer_Texte_Debut(ByVal p_Texte As String)

      ' Réinitialiser le format de la police
      _oRichTextBox.SelectionFont = _Rtf_Font
      _oRichTextBox.SelectionBackColor = Color.White
      _oRichTextBox.SelectionColor = Color.Black
      _oRichTextBox.SelectionBullet = False

      ' Positionner le curseur au début du texte
      _oRichTextBox.SelectionStart = 0

      _oRichTextBox.InsertText(p_Texte)

   End Sub

   Public Sub Ajouter_Rtf_Fin(ByVal p_Rtf As String)

      Dim oRTF As VSRichTextBox
      Dim oDataObject As DataObject

      ' Réinitialiser le format de la police
      _oRichTextBox.SelectionFont = _Rtf_Font
      _oRichTextBox.SelectionBackColor = Color.White
      _oRichTextBox.SelectionColor = Color.Black
      _oRichTextBox.SelectionBullet = False

      ' The RTF is loaded into a separate box and passed through the clipboard, so it is pasted at
      ' the end of the buffer with its own formatting.
      oRTF = New VSRichTextBox
      oRTF.Rtf = p_Rtf

      ' The clipboard is cleared before and after the paste, so whatever it held before the call
      ' is lost.
      Clipboard.Clear()

      oDataObject = New DataObject
      oDataObject.SetData(DataFormats.Rtf, oRTF.Rtf)
      Clipboard.SetDataObject(oDataObject)

      ' Uses the length of the RTF markup, which is at least the length of the text, as the caret
      ' position, to place the caret past the last character.
      _oRichTextBox.SelectionStart = _oRichTextBox.Rtf.Length
      _oRichTextBox.Paste()

      Clipboard.Clear()

   End Sub

   Public Sub Ajouter_Texte_Fin(ByVal p_Texte As String)

      _oRichTextBox.AppendText(p_Texte, True)

   End Sub

   Public Sub Imprimer_Texte(ByRef e As PrintPageEventArgs)
      ' Printing is delegated to the rich text box, using the current page's event arguments.
      _oRichTextBox.Print(e)
   End Sub

End Class
