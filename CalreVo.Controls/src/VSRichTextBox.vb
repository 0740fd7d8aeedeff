' Extends the rich text box with drag-and-drop insertion of text or dropped file paths, link
' opening limited to a few schemes, a context menu rebuilt each time it opens, insert and append
' helpers that move the caret, and paged printing. To print, a caller invokes Print from each
' PrintPage event; Print passes the stored start position m_posINI to FormatRange, which sends the
' page and margin bounds to the control and returns where the next page starts. Menu captions come
' from the Shared Msg_ properties, so setting one changes every instance; an empty caption falls
' back to the string table.
Option Explicit On

Imports System.ComponentModel
Imports RichTextBox = System.Windows.Forms.RichTextBox
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class VSRichTextBox
    Inherits RichTextBox

#Region "P R I V A T E"
    Friend WithEvents EditMenu As ContextMenuStrip
    ''' <summary>
    ''' Field order in these three structures follows the native FORMATRANGE layout (two device
    ''' contexts, margin rectangle, page rectangle, character range), because FormatRange copies
    ''' them field by field into unmanaged memory.
    ''' </summary>
    Private Structure TwipRectangle
        Public Left As Int32
        Public Top As Int32
        Public Right As Int32
        Public Bottom As Int32
    End Structure
    Private Structure CharSpan
        Public StartChar As Int32
        Public EndChar As Int32
    End Structure
    Private Structure FormatRangeInfo
        Public Hdc As IntPtr
        Public HdcTarget As IntPtr
        Public MarginRect As TwipRectangle
        Public PageRect As TwipRectangle
        Public CharRange As CharSpan
    End Structure
    Private Declare Function SendMessage Lib "USER32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr


    Private Const twipsPerInch As Double = 14.4
    Private Const WM_USER As Integer = 1024
    Private Const EM_FORMATRANGE As Integer = 1081

    ''' <summary>
    ''' Holds the character where the next printed page begins, so it keeps its value between
    ''' PrintPage events and is reset to 0 once the last page is printed.
    ''' </summary>
    Dim m_posINI As Integer = 0
#End Region

#Region "P U B L I C"
    ''' <summary>
    ''' These captions are Shared, so one assignment relabels the menus of all instances; an empty
    ''' string keeps the string-table default.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_Cut As String = ""
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_Copy As String = ""
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_Paste As String = ""
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_Delete As String = ""
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_SelectAll As String = ""


    Public Shadows Property [Rtf]() As String
        Get
            Return MyBase.Rtf
        End Get
        Set(ByVal Value As String)
            ' Null or empty input clears the box. Otherwise input that starts with the
            ' string-table prefix is loaded as RTF, and anything else is loaded as plain text
            ' instead of being parsed.
            If Value IsNot Nothing AndAlso Not IsDBNull(Value) AndAlso Not String.IsNullOrEmpty(Value) Then
                If Value.StartsWith(StringTable.cmj(36232)) Then MyBase.Rtf = Value Else MyBase.Text = Value
            Else
                MyBase.Text = String.Empty
            End If
        End Set
    End Property

#End Region

    Private Sub Me_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Accepting the drag here is what allows Me_DragDrop to run; anything other than text or
        ' files shows the no-drop cursor.
        If e.Data.GetDataPresent(DataFormats.Text) OrElse
           e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Allow the drop of text or files
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ':::::::::::::::::::::::::::::::::::::::::::::::
    Private Sub Me_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' If Data could be converted to text
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            'The data is already converted into text by .net
            ' We can just put it into the textbox text.
            InsertText((e.Data.GetData(DataFormats.Text)))

        ElseIf (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            ' Each dropped path is inserted at the caret, followed by a string-table suffix, in
            ' the order the drop supplied them.
            Dim files() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            Dim i = 0, _file As String
            While i < files.Length
                _file = files(i)
                InsertText(_file + StringTable.cmj(36250))

                i += 1
            End While

        End If
        ' The insertion is done by hand, so the effect is reset to None and the drag source has no
        ' copy or move to finish.
        e.Effect = DragDropEffects.None
    End Sub
    Private Sub My_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles Me.LinkClicked
        Dim link As Uri = Nothing
        ' Only absolute URIs with an http, https, ftp or mailto scheme are handed to the shell;
        ' other link text is ignored, and a failed launch is swallowed so the click causes no
        ' error.
        If Not Uri.TryCreate(e.LinkText, UriKind.Absolute, link) Then Exit Sub
        If link.Scheme <> Uri.UriSchemeHttp AndAlso link.Scheme <> Uri.UriSchemeHttps AndAlso
           link.Scheme <> Uri.UriSchemeFtp AndAlso link.Scheme <> Uri.UriSchemeMailto Then Exit Sub
        Try : Diagnostics.Process.Start(link.AbsoluteUri) : Catch : End Try
    End Sub


#Region "M E N U"
    ''' <summary>
    ''' The menu starts empty because CtxMenú_Opening fills it each time it opens; AllowDrop must be
    ''' set for the drag handlers to receive any events.
    ''' </summary>
    Private Sub Configure_Editable_Menú()
        'Crear Menu Contextual
        EditMenu = New ContextMenuStrip
        Me.ContextMenuStrip = EditMenu
        Me.AllowDrop = True
    End Sub


#End Region


    Public Sub New() 'CONSTRUCTOR
        MyBase.New()

        Configure_Editable_Menú()

    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    ':::::::::::::::::::::::::::::::::::::::::::::::
    'MÉTODO INSERTAR TEXTO
    Public Sub InsertText(ByVal p_Texte As String) 'INSERTAR TEXTO EN LA POSICION DEL CURSOR
        Dim code As String
        ' The prefix is taken from the RTF markup, not the plain text, so its length counts RTF
        ' characters; it is used only to place the caret after the insert.
        code = Rtf.Substring(0, SelectionStart)
        ' Text that doesn't end with one string-table suffix gets another appended before
        ' insertion.
        If Not p_Texte.EndsWith(StringTable.cmj(36226)) Then p_Texte &= StringTable.cmj(36255)

        ' A zero-length selection makes the assignment below insert at the caret instead of
        ' replacing any selected text.
        Me.SelectionLength = 0
        Me.SelectedText = p_Texte
        SelectionStart = code.Length + p_Texte.Length
        Me.SelectionLength = 0
        Me.ScrollToCaret()
        Me.Focus()
    End Sub

    ':::::::::::::::::::::::::::::::::::::::::::::::
    'MÉTODO AÑADIR TEXTO
    Public Overloads Sub AppendText(ByVal p_Texte As String, ByVal p_NewLine As Boolean) 'INSERTAR TEXTO AL FINAL
        ' The separator is prepended only when the box already has text, so the first appended
        ' line doesn't start with it.
        If p_NewLine AndAlso Me.Text.Length > 0 Then p_Texte = StringTable.cmj(36253) & p_Texte
        MyBase.AppendText(p_Texte)
        ' The caret is placed using the RTF length, which is at least as large as the text length,
        ' so that it ends up after the appended text before scrolling.
        SelectionStart = Rtf.Length
        SelectionLength = 0
        ScrollToCaret()
        Me.Focus()
    End Sub

    ':::::::::::::::::::::::::::::::::::::::::::::::
    'IMPRIMIR
    Public Sub Print(ByVal e As PrintPageEventArgs)
        ' With charTo of -1 the range runs to the end of the text. For example, with 5000
        ' characters where 1800 fit on page one, m_posINI becomes 1800 and HasMorePages is set; on
        ' the page where it reaches 5000 it resets to 0 for the next print job.
        m_posINI = FormatRange(m_posINI, -1, e)
        If m_posINI < TextLength Then
            e.HasMorePages = True
        Else
            m_posINI = 0
        End If
    End Sub

    Private Function FormatRange(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As PrintPageEventArgs) As Integer
        If TextLength = 0 Then Return 0
        If charTo > -1 Then
            ' An end beyond the text is clamped to TextLength, and a start past the end returns
            ' that end without rendering anything.
            If charTo > TextLength Then charTo = TextLength
            If charFrom > charTo Then Return charTo
        End If

        Dim cRange As CharSpan
        cRange.StartChar = charFrom
        cRange.EndChar = charTo

        Dim rectToPrint As TwipRectangle
        ' The print bounds are in hundredths of an inch and the message expects twips (1440 per
        ' inch), so each value is multiplied by 14.4; a margin of 100 becomes 1440 twips.
        rectToPrint.Top = CInt(e.MarginBounds.Top * twipsPerInch)
        rectToPrint.Bottom = CInt(e.MarginBounds.Bottom * twipsPerInch)
        rectToPrint.Left = CInt(e.MarginBounds.Left * twipsPerInch)
        rectToPrint.Right = CInt(e.MarginBounds.Right * twipsPerInch)

        Dim rectPage As TwipRectangle
        rectPage.Top = CInt(e.PageBounds.Top * twipsPerInch)
        rectPage.Bottom = CInt(e.PageBounds.Bottom * twipsPerInch)
        rectPage.Left = CInt(e.PageBounds.Left * twipsPerInch)
        rectPage.Right = CInt(e.PageBounds.Right * twipsPerInch)

        ' The device context taken here must be released below before the Graphics object is used
        ' again.
        Dim hdc As IntPtr = e.Graphics.GetHdc()

        Dim fmtRange As FormatRangeInfo
        fmtRange.CharRange = cRange
        fmtRange.Hdc = hdc
        fmtRange.HdcTarget = hdc
        fmtRange.MarginRect = rectToPrint
        fmtRange.PageRect = rectPage

        Dim res As IntPtr = IntPtr.Zero
        Dim wparam As IntPtr = IntPtr.Zero
        ' A wParam of 1 asks the control to draw the range and not only measure it.
        wparam = New IntPtr(1)
        Dim lparam As IntPtr = IntPtr.Zero
        ' The structure is copied into unmanaged memory for the message and freed right after the
        ' call returns.
        lparam = Marshal.AllocCoTaskMem(Marshal.SizeOf(fmtRange))
        Marshal.StructureToPtr(fmtRange, lparam, False)

        res = SendMessage(Me.Handle, EM_FORMATRANGE, wparam, lparam)

        Marshal.FreeCoTaskMem(lparam)
        e.Graphics.ReleaseHdc(hdc)

        ' The result is the index of the first character that didn't fit, which Print uses as the
        ' next page's start.
        Return res.ToInt32()
    End Function


#Region "E V E N T O S   M E N U"
    Private Sub CtxMenú_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles EditMenu.Opening

        ' Items are cleared and re-added on each opening so their enabled state matches the
        ' current selection, text and ReadOnly setting.
        Dim items As ToolStripItemCollection = EditMenu.Items
        With items
            .Clear()
            If Not Me.ReadOnly Then .Add(IIf(Msg_Cut.Length > 0, Msg_Cut, StringTable.cmj(36247)), Nothing, AddressOf Cortar).Enabled = SelectedText.Length > 0
            .Add(IIf(Msg_Copy.Length > 0, Msg_Copy, StringTable.cmj(36240)), Nothing, AddressOf Copiar).Enabled = SelectedText.Length > 0
            If Not Me.ReadOnly Then
                .Add(IIf(Msg_Paste.Length > 0, Msg_Paste, StringTable.cmj(36201)), Nothing, AddressOf Pegar)
                .Add(IIf(Msg_Delete.Length > 0, Msg_Delete, StringTable.cmj(36194)), Nothing, AddressOf Suprimir).Enabled = SelectedText.Length > 0
            End If
            ' Adds a caption-only item with no click handler between the editing commands and
            ' Select All.
            .Add(StringTable.cmj(36216))
            .Add(IIf(Msg_SelectAll.Length > 0, Msg_SelectAll, StringTable.cmj(36214)), Nothing, AddressOf SeleccionarTodo).Enabled = Me.Text.Length > 0

        End With
        e.Cancel = EditMenu.Items.Count = 0
    End Sub

    Private Sub Negrita()
        ' The font family comes from the string table; the bold font is applied only when
        ' something is selected.
        Dim MyFont As New System.Drawing.Font(StringTable.cmj(36164), 12, FontStyle.Bold)
        If SelectionLength > 0 Then SelectionFont = MyFont
    End Sub
    Private Sub Cortar()
        ' Copying must come before deleting, because deleting first would empty the selection and
        ' nothing would be copied.
        Copiar()
        Suprimir()
    End Sub
    Private Sub Copiar()
        If SelectionLength > 0 Then Clipboard.SetText(Me.SelectedText)
    End Sub
    Private Sub Pegar()
        ' The paste runs only when the clipboard holds data convertible to text.
        If Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) Then Paste()
    End Sub
    Private Sub Suprimir()
        If SelectionLength > 0 Then SelectedText = ""
    End Sub
    Private Sub SeleccionarTodo()
        Me.SelectAll()
    End Sub
#End Region

End Class
