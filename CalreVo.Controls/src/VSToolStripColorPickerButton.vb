Option Explicit On
Option Strict On
Option Infer Off
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms
''' <summary>
''' Type spécifique de bouton de barre dont le but est de permettre la sélection d'une couleur.
''' </summary>
Class VSToolStripColorPickerButton : Inherits ToolStripDropDownButton
    Friend WithEvents ColorDropDown As ToolStripDropDown
    Private _Colors As New List(Of Color)
    Private _IsHorizontal As Boolean
    Private _RowCount As Integer, _ColumnCount As Integer
    ''' <summary>
    ''' Obtient ou définit la collection de couleurs affichées par le sélecteur de couleurs.
    ''' </summary>
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Colors() As List(Of Color)
        Get
            Return _Colors
        End Get
        Set(value As List(Of Color))
            ' The list is stored by reference, so later edits by the caller reach the next
            ' InitializeColorPicker call.
            _Colors = value
        End Set
    End Property
    ''' <summary>
    ''' Obtient ou définit si les couleurs sont affichées de façon horizontale ou non.
    ''' </summary>
    <Category("Color Picker")> <DefaultValue(False), Description("L'affichage des items sera horizontal.")>
    Public Property IsHorizontal() As Boolean
        Get
            Return _IsHorizontal
        End Get
        Set(value As Boolean)
            _IsHorizontal = value
        End Set
    End Property
    ''' <summary>
    ''' Obtient ou définit le nombre de lignes dans le sélecteur de couleurs, si la propriété 'IsHorizontal' est vraie.
    ''' </summary>
    <Category("Color Picker")> <DefaultValue(1), Description("Nombre de lignes si l'affichage est horizontal.")>
    Public Property RowCount() As Integer
        Get
            Return _RowCount
        End Get
        Set(value As Integer)
            _RowCount = value
        End Set
    End Property
    ''' <summary>
    ''' Obtient ou définit le nombre de colonnes dans le sélecteur de couleurs, si la propriété 'IsHorizontal' est fausse.
    ''' </summary>
    <Category("Color Picker")> <DefaultValue(1), Description("Nombre de colonnes si l'affichage est vertical.")>
    Public Property ColumnCount() As Integer
        Get
            Return _ColumnCount
        End Get
        Set(value As Integer)
            _ColumnCount = value
        End Set
    End Property
    ''' <summary>
    ''' Déclenche lorsq'une couleur est sélectionnée.
    ''' </summary>
    Public Event ColorClick As VSToolStripColorClickEventHandler
    ''' <summary>
    ''' Initialise l'instance de la classe <see cref="VSToolStripColorPickerButton"/>.
    ''' </summary>
    Public Sub New()
        ' These values match the DefaultValue attributes, so the designer does not serialize them.
        Me.ColumnCount = 1
        Me.RowCount = 1
        Me.IsHorizontal = False
    End Sub
    ''' <summary>
    ''' Initialise la liste déroulante de couleurs.
    ''' </summary>
    Public Sub InitializeColorPicker()
        ' Layout, sizes and items are read only here, so later changes to Colors or the layout
        ' properties show only after another call, which builds a new drop-down.
        Dim previousDropDown As ToolStripDropDown = ColorDropDown
        ColorDropDown = New ToolStripDropDown

        If Not Me.IsHorizontal Then
            ' Any count below 2, including zero or negative, falls back to a single stacked
            ' column, so the table never gets fewer than two columns.
            If Me.ColumnCount < 2 Then
                ColorDropDown.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
            Else
                ColorDropDown.LayoutStyle = ToolStripLayoutStyle.Table
                ' LayoutSettings only becomes a TableLayoutSettings after LayoutStyle is set to
                ' Table, so this cast must stay after that assignment.
                With DirectCast(ColorDropDown.LayoutSettings, TableLayoutSettings)
                    ' Columns stay fixed and rows grow to fit, so 10 colors in 4 columns give 3
                    ' rows holding 4, 4 and 2 swatches.
                    .GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
                    .ColumnCount = Me.ColumnCount
                End With
            End If
        Else

            If Me.RowCount < 2 Then
                ColorDropDown.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            Else
                ColorDropDown.LayoutStyle = ToolStripLayoutStyle.Table
                With DirectCast(ColorDropDown.LayoutSettings, TableLayoutSettings)
                    ' Rows stay fixed and columns grow, so 10 colors in 3 rows give 4 columns.
                    .GrowStyle = TableLayoutPanelGrowStyle.AddColumns
                    .RowCount = Me.RowCount
                End With
            End If
        End If

        Dim bColor As VSToolStripColorPickerItem
        ' Colors must not be Nothing here. An empty list gives an empty drop-down, and duplicate
        ' colors each get their own swatch.
        For Each color As Color In Colors
            bColor = New VSToolStripColorPickerItem(color)
            AddHandler bColor.Click, AddressOf Color_Click
            ColorDropDown.Items.Add(bColor)
        Next

        Me.DropDown = ColorDropDown
        If previousDropDown IsNot Nothing AndAlso previousDropDown IsNot ColorDropDown Then previousDropDown.Dispose()

    End Sub
    ''' <summary>
    ''' Se produit lorsqu'un élément de couleur dans la liste déroulante est pointé et cliqué.
    ''' </summary>
    ''' <param name="sender">L'objet qui déclenche l'événement.</param>
    ''' <param name="e">Instance d'<see cref="EventArgs" /> contenant les données de l'événement.</param>
    Private Sub Color_Click(sender As Object, e As EventArgs)
        'Retour de la couleur en lançant l'event en y joignant la couleur sélectionnée
        RaiseEvent ColorClick(Me, DirectCast(sender, VSToolStripColorPickerItem).ItemColor)
    End Sub
End Class
