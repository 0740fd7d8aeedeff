' Provides a split button whose face shows a colour swatch and whose context menu lists a palette,
' an optional default entry and an optional custom entry. AddColor, AddDefaultColorItem and
' AddCustomColorItem only record state, and BuildDropDownList turns that state into menu items.
' The current choice is held as an ARGB integer, where 0 stands for the default entry. Setting the
' choice redraws the swatch and rebuilds the menu so the check mark follows it. Menu clicks update
' the choice and raise ColorClick, or CustomColorClick, which lets a handler supply or cancel a
' colour.
Option Explicit On
Imports System.ComponentModel

''' -----------------------------------------------------------------------------
''' Project	 : CalreVo.Controls
''' Class	 : VSColorSplitButton
''' -----------------------------------------------------------------------------
''' <summary>
''' Un bouton de sélection de couleur
''' </summary>
''' -----------------------------------------------------------------------------
Partial Public Class VSColorSplitButton
    Inherits VSSplitButton

#Region " Constructors "
    ''' <summary>
    ''' Starts with white selected (ARGB -1) and with no default or custom entry; the menu stays
    ''' empty until BuildDropDownList runs or a colour is assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _contextMenu = New ContextMenuStrip
        Me.ContextMenuStrip = _contextMenu
        _DefaultColor = Color.White
        _SelectedColor = Color.White.ToArgb()
        _stateSelected = False
        _DefaultItemText = ""
        _addCustomColor = False
        _customItemText = ""
    End Sub
#End Region

#Region " Vars "
    ''' <summary>
    ''' Palette keyed by ARGB value, so each colour appears at most once; the string is the menu
    ''' label.
    ''' </summary>
    Private _hColorList As New Dictionary(Of Integer, String)
    Private _DefaultColor As Color
    ''' <summary>
    ''' ARGB of the current choice; 0 means the default entry rather than a palette colour.
    ''' </summary>
    Private _SelectedColor As Integer
    ''' <summary>
    ''' Set by AddDefaultColorItem; BuildDropDownList adds the default entry only when this is true.
    ''' </summary>
    Private _stateSelected As Boolean
    Private _DefaultItemText As String
    Private _addCustomColor As Boolean
    Private _customItemText As String
    Private _contextMenu As New ContextMenuStrip
#End Region

#Region " Dispose "
    ''' <summary>
    ''' Walks the menu items and detaches the handler that matches each item's IsDefaultItem or
    ''' IsCustomItem flag, the same flags BuildDropDownList used when attaching them; separators are
    ''' skipped.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            For Each ctrlMenuItem As ToolStripItem In _contextMenu.Items
                If TypeOf ctrlMenuItem Is VSToolStripColorMenuItem Then
                    If CType(ctrlMenuItem, VSToolStripColorMenuItem).IsDefaultItem Then
                        Try
                            RemoveHandler ctrlMenuItem.Click, AddressOf _mnuAucuneCouleur_Click
                        Catch ex As Exception
                        End Try
                    ElseIf CType(ctrlMenuItem, VSToolStripColorMenuItem).IsCustomItem Then
                        Try
                            RemoveHandler ctrlMenuItem.Click, AddressOf _mnuPaletteCouleur_clickCustom
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            RemoveHandler ctrlMenuItem.Click, AddressOf _mnuPaletteCouleur_Click
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region " Properties "

#Region " Properties Pubic "
    Public ReadOnly Property ColorList() As Dictionary(Of Integer, String)
        Get
            Return _hColorList
        End Get
    End Property
    <CategoryAttribute("Appearance"), DescriptionAttribute("Obtient la couleur par défaut")> _
    Public ReadOnly Property DefaultColor() As Color
        Get
            Return _DefaultColor
        End Get
    End Property
    <CategoryAttribute("Appearance"), DefaultValue(GetType(System.Drawing.Color), "0, 255, 255, 255"), _
     DescriptionAttribute("Obtient ou définit la couleur sélectionnée")> _
    Public Property SelectedColor() As Color
        Get
            ' Converts the stored integer directly, so a stored 0 returns transparent black even
            ' though the swatch is drawn with DefaultColor.
            Return Color.FromArgb(Me._SelectedColor)
        End Get
        Set(ByVal value As Color)
            Me.SelectedColorARGB = value.ToArgb()
        End Set
    End Property
    <CategoryAttribute("Appearance"), Bindable(True), DefaultValue(-1), _
     DescriptionAttribute("Obtient ou définit la couleur sélectionnée (sous forme d'entier")> _
    Public Property SelectedColorARGB() As Integer
        Get
            Return Me._SelectedColor
        End Get
        Set(ByVal value As Integer)
            ' Stored first so that CreatePictureColor and BuildDropDownList see the new value; for
            ' example Color.Red gives -65536, the swatch turns red and the palette entry keyed
            ' -65536 gets the check mark.
            Me._SelectedColor = value
            Dim oldImage As Image = Me.Image
            If value = 0 Then
                Me.Image = CreatePictureColor(_DefaultColor)
            Else
                Me.Image = CreatePictureColor(Color.FromArgb(Me._SelectedColor))
            End If
            ' The old swatch is disposed only after Image points to the new one, so the control
            ' never shows a disposed bitmap.
            If oldImage IsNot Nothing Then oldImage.Dispose()
            Me.Refresh()
            ' The menu is rebuilt on every assignment, including assignments that come through
            ' data binding, so the check mark always matches the stored value.
            BuildDropDownList()
        End Set
    End Property
#End Region

#Region " Properties Friend "

#End Region

#End Region

#Region " Events "

#Region " Events Declaration "
    Public Event ColorClick As VSColorSplitButtonEventHandler
    Public Event CustomColorClick As VSColorSplitButtonEventHandler
#End Region

#End Region

#Region " Methods "

#Region " Methods Pubic "
    ''' <summary>
    ''' Returns a new 16x16 bitmap owned by the caller; only a 15x15 area is filled, so the last row
    ''' and column stay transparent.
    ''' </summary>
    Private Function CreatePictureColor(ByVal c As Color) As Image
        Dim img As Image = New Bitmap(16, 16)
        Dim g As Graphics
        g = Graphics.FromImage(img)
        Using InConfigBrush As Object = New SolidBrush(c)
            g.FillRectangle(InConfigBrush, New Rectangle(0, 0, 15, 15))
            g.Flush()
            g.Dispose()
        End Using
        Return img
    End Function
    Public Overrides Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        ' Binds the integer property, so the data member exchanges ARGB integers rather than Color
        ' values.
        Me._BindData = New Binding("SelectedColorARGB", DataSource, DataMember)
        Me.DataBindings.Add(_BindData)
        AddHandler Me._BindData.Format, AddressOf _BindData_Format
        AddHandler Me._BindData.Parse, AddressOf _BindData_Parse
    End Sub
    ''' <summary>
    ''' Empties only the palette and the menu; the default and custom entry settings are kept for
    ''' the next build.
    ''' </summary>
    Public Sub ClearDropDownList()
        _contextMenu.Items.Clear()
        Me._hColorList.Clear()
    End Sub
    Public Sub AddColor(ByVal p_color As Color, ByVal p_LabelText As String)
        AddColor(p_color.ToArgb, p_LabelText)
    End Sub
    Public Sub AddColor(ByVal p_colorARGB As Integer, ByVal p_LabelText As String)
        ' A repeated ARGB value is ignored and keeps its first label; the menu changes only on the
        ' next BuildDropDownList.
        If Me._hColorList.ContainsKey(p_colorARGB) Then Return
        Me._hColorList.Add(p_colorARGB, p_LabelText)
    End Sub
    Public Sub AddDefaultColorItem(ByVal p_colorARGB As Integer, ByVal p_LabelText As String)
        AddDefaultColorItem(Color.FromArgb(p_colorARGB), p_LabelText)
    End Sub
    ''' <summary>
    ''' Adds a first menu item that stands for "no colour chosen", shown with p_color.
    ''' </summary>
    Public Sub AddDefaultColorItem(ByVal p_color As Color, ByVal p_LabelText As String)
        ' Only records the colour and label; the entry appears on the next BuildDropDownList.
        Me._DefaultColor = p_color
        Me._DefaultItemText = p_LabelText
        Me._stateSelected = True
    End Sub
    Public Sub AddCustomColorItem(ByVal p_LabelText As String)
        Me._addCustomColor = True
        Me._customItemText = p_LabelText
    End Sub
    Public Sub BuildDropDownList()
        Dim mnuItem As VSToolStripColorMenuItem
        Dim isSelected As Boolean = False
        Dim lstMenuItems As ToolStripItemCollection = Me._contextMenu.Items
        'need to clear existing items otherwise, 
        'items will be added each time the drop down list is built
        lstMenuItems.Clear()

        ' The default entry comes first, followed by a separator, and is checked when the stored
        ' choice is 0.
        If _stateSelected Then
            mnuItem = New VSToolStripColorMenuItem(Me._DefaultColor)
            If Me._SelectedColor = 0 Then
                mnuItem.Checked = True
                isSelected = True
            End If
            mnuItem.Text = Me._DefaultItemText
            mnuItem.IsDefaultItem = True
            AddHandler mnuItem.Click, AddressOf _mnuAucuneCouleur_Click
            lstMenuItems.Add(mnuItem)
            lstMenuItems.Add(New ToolStripSeparator)
        End If

        For Each colorEntry As KeyValuePair(Of Integer, String) In Me._hColorList
            mnuItem = New VSToolStripColorMenuItem(Color.FromArgb(colorEntry.Key))
            mnuItem.Text = colorEntry.Value
            ' Matching is by ARGB equality, so any Color with the same four channel values checks
            ' this entry.
            If colorEntry.Key = Me._SelectedColor Then ' this item is selected
                mnuItem.Checked = True
                isSelected = True
            End If
            AddHandler mnuItem.Click, AddressOf _mnuPaletteCouleur_Click
            lstMenuItems.Add(mnuItem)
        Next
        If _addCustomColor Then
            lstMenuItems.Add(New ToolStripSeparator)
            ' When no earlier entry matched, the current colour is not in the palette, so the
            ' custom entry shows it and is checked; for example a selected blue (-16776961) absent
            ' from the palette gives a blue, checked custom entry. Otherwise the entry shows white
            ' and is unchecked.
            If isSelected Then
                mnuItem = New VSToolStripColorMenuItem(Color.White)
            Else
                mnuItem = New VSToolStripColorMenuItem(Me.SelectedColor)
                mnuItem.Checked = True
            End If
            mnuItem.Text = Me._customItemText
            mnuItem.IsCustomItem = True
            AddHandler mnuItem.Click, AddressOf _mnuPaletteCouleur_clickCustom
            lstMenuItems.Add(mnuItem)
        End If
    End Sub
#End Region

#Region " Methods Private "

#Region " Binding "
    Private Sub _BindData_Format(ByVal sender As Object, ByVal e As ConvertEventArgs)
        ' A DBNull from the data source becomes 0, which selects the default entry.
        If IsDBNull(e.Value) Then
            e.Value = 0
        End If
    End Sub
    Private Sub _BindData_Parse(ByVal sender As Object, ByVal e As ConvertEventArgs)
    End Sub
#End Region

#Region " Event handler "
    ''' <summary>
    ''' lance un événement permettant de choisir une couleur par défaut
    ''' </summary>
    Private Sub _mnuAucuneCouleur_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Performs the same steps as assigning 0 to SelectedColorARGB, but the event arguments
        ' carry DefaultColor and True to mark the default choice.
        Me._SelectedColor = 0
        Dim oldImage As Image = Me.Image
        Me.Image = CreatePictureColor(Me._DefaultColor)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        Me.Refresh()
        BuildDropDownList()
        RaiseEvent ColorClick(Me, New VSColorSplitButtonEventArgs(_DefaultColor, True))
    End Sub
    ''' <summary>
    ''' The SelectedColor assignment redraws the swatch and rebuilds the menu before ColorClick is
    ''' raised, so handlers see the new state.
    ''' </summary>
    Private Sub _mnuPaletteCouleur_Click(ByVal sender As Object, ByVal e As EventArgs)
        'la couleur du menuStrip
        Me.SelectedColor = CType(sender, VSToolStripColorMenuItem).ItemColor

        'lance un événement sur la couleur sélectionnée dans le menu
        RaiseEvent ColorClick(Me, New VSColorSplitButtonEventArgs(Me.SelectedColor, False))
    End Sub
    ''' <summary>
    ''' The handler receives the current colour and may replace ea.Color or set Cancel; the result
    ''' is applied only after the event returns.
    ''' </summary>
    Private Sub _mnuPaletteCouleur_clickCustom(ByVal sender As Object, ByVal e As EventArgs)
        'lance un événement sur une couleur choisie par l'utilisateur
        Dim ea As New VSColorSplitButtonEventArgs(Me.SelectedColor, False)

        ' s'il y a un gestionnaire pour l'événement, lancer l'événement
        RaiseEvent CustomColorClick(Me, ea)

        ' sortir si l'action est annulée
        If Not ea.Cancel Then
            ' vérifier la nouvelle couleur

            Dim newColor As Object
            ' Assigning Nothing to a Color gives Color.Empty, whose ARGB is 0, so that branch
            ' selects the default entry.
            newColor = ea.Color
            If newColor Is Nothing Then
                Me.SelectedColor = Nothing
            Else
                Me.SelectedColor = CType(newColor, System.Drawing.Color)
            End If
        End If
    End Sub
#End Region

#End Region

#End Region

#Region " EventArgs "
    ''' <summary>
    ''' Signature shared by ColorClick and CustomColorClick.
    ''' </summary>
    Public Delegate Sub VSColorSplitButtonEventHandler(ByVal sender As Object, _
                           ByVal e As VSColorSplitButtonEventArgs)
#End Region

End Class
