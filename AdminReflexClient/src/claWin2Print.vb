Imports System.Drawing.Printing
Imports CalreVo.Controls
Imports CalreVo.Kernel

''' <summary>
''' Keeps a cursor (_X, _Y), a page counter and a paragraph counter across PrintPage calls.
''' Every drawing method re-aligns the one shared StringFormat before using it.
''' </summary>
Public Class claWin2Print
	Private _PageSettings As New PageSettings
	Private _PrintDocument As PrintDocument
	Private _Paragraph As Integer = 0
	Private _PageNum As Integer = 0
	Private _X As Integer = 0
	Private _Y As Integer = 0
	Private _StringFormat As New StringFormat

	Private _oRichTextBox As VSRichTextBox

	Public Sub New(ByVal p_PrintDocument As PrintDocument)
		_PrintDocument = p_PrintDocument
		' Margins are in hundredths of an inch: left 50, right 50, top 75, bottom 100. The cursor is
		' placed from them, not read back from the page settings (Mono asks for a printer there).
		Dim oMarges As New Drawing.Printing.Margins(50, 50, 75, 100)
		_PageSettings.Margins = oMarges

		_X = oMarges.Left
		_Y = oMarges.Top

		_StringFormat.Trimming = StringTrimming.Character
	End Sub

	Public Property PageSettings() As PageSettings
		Get
			Return _PageSettings
		End Get
		Set(ByVal value As PageSettings)
			' Assigning new page settings also moves the cursor back to the top-left margin.
			_PageSettings = value

			_X = _PageSettings.Margins.Left
			_Y = _PageSettings.Margins.Top
		End Set
	End Property

	Public Property Paragraph() As Integer
		Get
			Return _Paragraph
		End Get
		Set(ByVal value As Integer)
			_Paragraph = value
		End Set
	End Property

	Public Property X() As Integer
		Get
			Return _X
		End Get
		Set(ByVal value As Integer)
			_X = value
		End Set
	End Property

	Public Property Y() As Integer
		Get
			Return _Y
		End Get
		Set(ByVal value As Integer)
			_Y = value
		End Set
	End Property

	Public Sub Ouvrir_Apercu()

		'Création de l'objet graphique de l'aperçu avant impression.
		Dim oFrmPrintPreView As New frmPrintPreview

		' These handlers are removed in the Finally below, so the dialog stops calling into
		' this object once it is closed.
		AddHandler oFrmPrintPreView.OnReBuild, AddressOf Me.Apercu_OnRebuild
		AddHandler oFrmPrintPreView.GetPageCount, AddressOf Me.Apercu_GetPageCount

		'initialisation des réglages 
		_PrintDocument.DefaultPageSettings = _PageSettings.Clone
		' The counters restart for each preview. The page count reported to the preview is
		' whatever NewPage has added since this point.
		_Paragraph = 0
		_PageNum = 0

		With oFrmPrintPreView
			.Icon = frmMainAdmin.DefInstance.Icon

			'Affiichage de l'aperçu
			.Formulaire_Configurer(_PrintDocument)
			Try
				.ShowDialog()

				'recopie des propriétés de "Mis en page" de l'aperçu
				_PageSettings.Landscape = _PrintDocument.DefaultPageSettings.Landscape
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Information)
			Finally
				RemoveHandler oFrmPrintPreView.OnReBuild, AddressOf Me.Apercu_OnRebuild
				RemoveHandler oFrmPrintPreView.GetPageCount, AddressOf Me.Apercu_GetPageCount
				.Dispose()
			End Try
		End With
	End Sub

	Public Sub Apercu_OnRebuild()
		'réinitilisation du paragraphe
		_Paragraph = 0
	End Sub

	''' <summary>
	''' Reports the pages counted by NewPage. The printing code must call NewPage for this count
	''' to be right.
	''' </summary>
	Public Sub Apercu_GetPageCount(ByRef PageCount As Integer)
		'récupération du nombre de page
		PageCount = _PageNum
	End Sub

	Public Sub Impression_Directe()
		Dim oFrmPrint As New PrintDialog
		Dim result As DialogResult

		' The document gets a copy, and _PageNum is not reset here as it is in the preview.
		_PrintDocument.DefaultPageSettings = _PageSettings.Clone

		_Paragraph = 0

		With oFrmPrint
			.Document = _PrintDocument
			Try
				result = .ShowDialog()
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Information)
				.Dispose()
				Exit Sub
			End Try

			'Et on libère les ressources dynamiques
			.Dispose()
		End With

		' Print errors are reported to the user in a message box.
		If result = DialogResult.OK Then
			Try
				_PrintDocument.Print()
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Information)
			End Try
		End If
	End Sub

	Public Sub Configurer_Impression()
		Dim oFrmPageSetup As New PageSetupDialog
		'initialisation des réglages d'impression
		oFrmPageSetup.PageSettings = PageSettings.Clone
		' Margins are converted from thousandths of an inch to hundredths of a millimetre
		' before the dialog shows them, e.g. 50 becomes 127.
		oFrmPageSetup.PageSettings.Margins = PrinterUnitConvert.Convert(oFrmPageSetup.PageSettings.Margins, PrinterUnit.ThousandthsOfAnInch, PrinterUnit.HundredthsOfAMillimeter)

		Try
			If oFrmPageSetup.ShowDialog = Windows.Forms.DialogResult.OK Then
				' Only OK replaces the settings. Unlike the property setter, this only moves
				' _X to the new left margin and leaves _Y.
				_PageSettings = oFrmPageSetup.PageSettings.Clone
				_X = _PageSettings.Margins.Left
			End If
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information)
		Finally
			oFrmPageSetup.Dispose()
		End Try
	End Sub

	Public Sub NewPage()
		_PageNum += 1
	End Sub

	Public Sub NextParagraph()
		_Paragraph += 1
	End Sub

	'<summary>Imprime le titre du document.a lamême position sur toutes les pages</summary>
	'------------------------------------------------------------------------------------------------
	Public Sub Imprimer_Titre(ByRef e As PrintPageEventArgs, ByVal p_Titre As String)
		Dim newBrush As SolidBrush = New SolidBrush(Drawing.Color.Black)
		Dim newFont As Font = New Font("Arial", 14, FontStyle.Bold)
		With _StringFormat
			.Alignment = StringAlignment.Center
			.LineAlignment = StringAlignment.Near
		End With

		' The title is drawn centred at the top of MarginBounds, independent of _Y. It lands
		' in the same place on every page and does not move the cursor.
		e.Graphics.DrawString(p_Titre, newFont, newBrush, e.MarginBounds, _StringFormat)
		newFont.Dispose()
		newBrush.Dispose()

	End Sub

	'<summary>Imprime ANNULE point 3 de e.MarginBounds</summary>
	'------------------------------------------------------------------------------------------------
	Public Sub Imprimer_Annule(ByRef e As PrintPageEventArgs)
		Dim newRectangle As New Rectangle
		Dim newBrush As SolidBrush = New SolidBrush(Drawing.Color.Black)
		Dim newFont As Font = New Font("Arial", 20, FontStyle.Bold)
		Dim strText As String = g_Local.GetText(Asy.IdRes, "_#0109", "ANNULE")

		newRectangle.X = e.MarginBounds.X
		' The text is raised 6 units above the top margin and right-aligned, which puts it at
		' the top-right of the margin area.
		newRectangle.Y = e.MarginBounds.Y - 6
		newRectangle.Size = e.MarginBounds.Size

		With _StringFormat
			.Alignment = StringAlignment.Far
			.LineAlignment = StringAlignment.Near
		End With

		e.Graphics.DrawString(strText, newFont, newBrush, newRectangle, _StringFormat)
		newFont.Dispose()
		newBrush.Dispose()
	End Sub

	'<summary>Imprime un trait horizontal à la position _Y de e.MarginBounds
	'Puis incrémente _Y</summary>
	'------------------------------------------------------------------------------------------------
	Public Sub Imprimer_Trait(ByRef e As PrintPageEventArgs)
		Dim newPen As Pen = New Pen(Color.Black, 2)

		e.Graphics.DrawLine(newPen, e.MarginBounds.Left, _Y, e.MarginBounds.Right, _Y)
		_Y += 5
		newPen.Dispose()
	End Sub

	'<summary>Ecrit le bas de page du document.a lamême position sur toutes les pages
	'</summary>
	'------------------------------------------------------------------------------------------------
	Public Sub Imprimer_bas_page(ByRef e As PrintPageEventArgs)
		Dim newBrush As SolidBrush = New SolidBrush(Drawing.Color.Black)
		Dim newFont As Font = New Font("Times New Roman", 8)

		' The footer box starts 25 units below the bottom margin and is one font line tall, so
		' it sits inside the bottom margin.
		Dim newRectangle As Rectangle = New Rectangle(e.MarginBounds.Left, e.MarginBounds.Bottom + 25, e.MarginBounds.Width, newFont.Height)
		Dim strText As String

		'---- Imprime la date à droite et le nom de l'application à gauche
		strText = "Exemplar Labs  -  ReflexClient-Administration"

		With _StringFormat
			.Alignment = StringAlignment.Near
			.LineAlignment = StringAlignment.Near
		End With

		e.Graphics.DrawString(strText, newFont, newBrush, newRectangle, _StringFormat)

		'Affiche la date à droite
		_StringFormat.Alignment = StringAlignment.Far
		' The same rectangle is reused with right alignment: the name goes on the left and the
		' date on the right of one line.
		strText = Today.ToShortDateString()
		e.Graphics.DrawString(strText, newFont, newBrush, newRectangle, _StringFormat)
		newFont.Dispose()
		newBrush.Dispose()

	End Sub

	'<summary>Imprime une ligne de texte Ajuste en fonction de _Y de e.MarginBounds et increment _Y</summary>
	'--------------------------------------------------------------------------------------------------------
	Public Sub Imprimer_Ligne(ByRef e As PrintPageEventArgs, ByVal p_Texte As String, Optional ByVal p_FontHeight As Single = 9)
		Dim newBrush As SolidBrush = New SolidBrush(Drawing.Color.Black)
		Dim newFont As Font = New Font("Times New Roman", p_FontHeight)
		Dim newRectangle As Rectangle = New Rectangle
		'Test pour pour savoir si on doit écire le texte dans les marges du bas
		If _Y + newFont.Height > e.MarginBounds.Bottom Then
			e.HasMorePages = True

			'Initialise le premier parragraphe de la nouvelle page
			_Y = e.MarginBounds.Top

			newFont.Dispose()
			newBrush.Dispose()
			Exit Sub
		End If

		With _StringFormat
			.Alignment = StringAlignment.Near
			.LineAlignment = StringAlignment.Near
		End With

		newRectangle.X = _X
		newRectangle.Y = _Y
		newRectangle.Width = e.MarginBounds.Width
		' The height runs down to the bottom margin, so long text may wrap onto several lines;
		' _Y advances by the height the wrapped text takes.
		newRectangle.Height = e.MarginBounds.Bottom - newRectangle.Y

		e.Graphics.DrawString(p_Texte, newFont, newBrush, newRectangle, _StringFormat)

		_Y += Math.Max(newFont.Height, CInt(Math.Ceiling(e.Graphics.MeasureString(p_Texte, newFont, New SizeF(newRectangle.Width, newRectangle.Height), _StringFormat).Height)))
		' _Paragraph advances only for lines actually drawn.
		_Paragraph += 1
		newFont.Dispose()
		newBrush.Dispose()

	End Sub

	'<summary>Crée un texte riche dans la mémoire</summary>
	'------------------------------------------------------------------------------------------------
	Public Sub Nouveau_Texte(Optional ByVal p_Texte As String = "")

		If _oRichTextBox IsNot Nothing Then _oRichTextBox.Dispose()
		_oRichTextBox = New VSRichTextBox
		' Each call replaces the previous rich text box, so any earlier text is discarded.
		_oRichTextBox.Text &= p_Texte

	End Sub

	'<summary>Ajoute du texte à la suite dans une ligne à la suite dans _oRichTextBox</summary>
	'------------------------------------------------------------------------------------------------
	Public Sub Ajouter_Texte(ByVal p_Texte As String)

		' The separator goes only between lines, so there is no leading blank line.
		' Nouveau_Texte must run first, or _oRichTextBox is Nothing.
		If _oRichTextBox.Text.Length > 0 Then _oRichTextBox.Text &= vbNewLine
		_oRichTextBox.Text &= p_Texte

	End Sub

	'<summary>Pour imprimer le contenu du Texte riche ( ! il faut préalablement initialiser _oRichTextBox)</summary>
	'------------------------------------------------------------------------------------------------
	Public Sub Imprimer_Texte(ByRef e As PrintPageEventArgs)

		' Nouveau_Texte must have run before this call.
		_oRichTextBox.Print(e)

	End Sub
End Class
