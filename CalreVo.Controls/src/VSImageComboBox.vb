' Owner-drawn combo box that paints each item itself: OnDrawItem draws the background, then
' optionally the image from the attached ImageList whose index matches the item index, then the
' item text beside it. Text comes from the bound DataTable's DisplayMember column, from a string
' item, or from a public DisplayMember property read by reflection. Rows whose ValueMember column
' equals "0" can be given their own text and colour through Item0Text and Item0ForeColor.
' DrawImageItem returns the horizontal space it used, and DrawItemText takes that as the left edge
' of the text.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

Public Class VSImageComboBox

#Region "Déclaration des Variables"
    Private sf As StringFormat 'propriétés d'une zone d'affichage
    Private m_Images As ImageList
    Private m_ImageItemVisible As Boolean = False
    Private m_Item0Text As String = ""
    ''' <summary>
    ''' Copied from ForeColor once, at construction, so a later ForeColor change does not carry over
    ''' to item 0's colour unless this property is set again.
    ''' </summary>
    Private m_Item0ForeColor As Color
#End Region

    Sub New()
        MyBase.new()
        InitializeComponent()
        InitializeDrawing()
    End Sub

    ''' <summary>
    ''' Item text is drawn on one line, centred vertically, in the item 0 colour set to the
    ''' control's fore colour until Item0ForeColor is given.
    ''' </summary>
    Private Sub InitializeDrawing()
        sf = New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        m_Item0ForeColor = Me.ForeColor
    End Sub

#Region "Propriétés"
    <System.ComponentModel.Category("Images"), _
    System.ComponentModel.Description("Le contrôle ImageList associé.")> _
    Public Property ImageList() As ImageList
        Get
            Return m_Images
        End Get
        Set(ByVal Value As ImageList)
            ' Unhooking the old list before hooking the new one stops a replaced ImageList from
            ' still triggering repaints, and keeps a list that is set twice from being subscribed
            ' twice.
            If Not m_Images Is Nothing Then RemoveHandler m_Images.RecreateHandle, AddressOf OnImageListRecreate
            m_Images = Value
            If Not m_Images Is Nothing Then AddHandler m_Images.RecreateHandle, AddressOf OnImageListRecreate
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Images"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Indique si une image doit être dessinée devant chaque élément.")> _
     Public Property ImageItemVisible() As Boolean
        Get
            Return m_ImageItemVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ImageItemVisible = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Indique le texte forcé de l'élément dont ValueMember='0'.")> _
     Public Property Item0Text() As String
        Get
            Return m_Item0Text
        End Get
        Set(ByVal Value As String)
            m_Item0Text = Value
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Indique la couleur du texte de l'élément dont ValueMember='0'.")> _
     Public Property Item0ForeColor() As Color
        Get
            Return m_Item0ForeColor
        End Get
        Set(ByVal Value As Color)
            m_Item0ForeColor = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Draws the image with the same index as the item at the item's top-left corner, at the
    ''' image's own size, and returns the x offset for the text. The offset is 2 when there is no
    ''' list or no image for that index, and otherwise the image width plus 2, so a 16-pixel image
    ''' gives 18.
    ''' </summary>
    Private Function DrawImageItem(ByVal gr As Graphics, ByVal rc As Rectangle, ByVal itemindex As Integer) As Integer
        Dim r As New Rectangle()
        If m_Images Is Nothing OrElse (itemindex < 0 Or itemindex >= m_Images.Images.Count) Then
            Return 2
        End If
        Dim img As Image = m_Images.Images(itemindex)
        r.X = rc.X
        r.Y = rc.Y
        r.Size = img.Size
        ' Growing ItemHeight to the tallest image drawn so far keeps later items from clipping it;
        ' the height never shrinks back.
        If Me.ItemHeight < img.Height Then
            Me.ItemHeight = img.Height
        End If
        gr.DrawImage(img, r)
        Return img.Width + 2
    End Function

#Region "Méthodes de gestion de l'évènement DrawItem"
    Private Sub DrawItemText(ByVal e As DrawItemEventArgs, ByVal textoffset As Integer)
        Dim MyItem As Object
        Dim rectangle As New Rectangle()
        Dim propInfo As PropertyInfo
        Dim sVal As String

        With e
            ' The text box starts at X = textoffset and loses that much width, so a 200-wide item
            ' with offset 18 leaves 182 pixels for text, which sf trims with an ellipsis.
            rectangle.X = textoffset
            rectangle.Y = .Bounds.Y
            rectangle.Width = .Bounds.Width - textoffset
            rectangle.Height = .Bounds.Height
            Dim myBrush As SolidBrush
            ' Table rows are read by e.Index, so this branch relies on the item order matching the
            ' row order of the bound DataTable.
            If TypeOf Me.DataSource Is DataTable Then
                ' With Option Strict Off, the cell value is compared late-bound with the string
                ' "0".
                If CType(Me.DataSource, DataTable).Rows(.Index).Item(Me.ValueMember) = "0" Then
                    ' When e.BackColor differs from the control's back colour, the item is
                    ' highlighted, and its text is drawn in the control's back colour to stand out
                    ' against the highlight; otherwise item 0 gets its own colour.
                    If .BackColor.Equals(Me.BackColor) Then
                        myBrush = New SolidBrush(Me.m_Item0ForeColor)
                    Else
                        myBrush = New SolidBrush(Me.BackColor)
                    End If
                Else
                    If .BackColor.Equals(Me.BackColor) Then
                        myBrush = New SolidBrush(Me.ForeColor)
                    Else
                        myBrush = New SolidBrush(Me.BackColor)
                    End If
                End If

                If Not (CType(Me.DataSource, DataTable).Rows(.Index).Item(Me.ValueMember) = "0") Then
                    'Le texte à afficher est le contenu du champ spécifié dans DisplayMember
                    'e.Index = Index de la ligne de la table source liée à la combobox.
                    'Me.Font = Police de la combobox.
                    'myBrush = Couleur du texte.
                    'sf = Positionnement.

                    sVal = CType(CType(Me.DataSource, DataTable).Rows(.Index).Item(Me.DisplayMember), String)
                    .Graphics.DrawString(sVal, Me.Font, myBrush, rectangle, sf)
                Else 'ValueMember = 0
                    ' An empty Item0Text falls back to the DisplayMember column, as for any other
                    ' row.
                    If m_Item0Text.Length > 0 Then
                        .Graphics.DrawString(m_Item0Text, Me.Font, myBrush, rectangle, sf)
                    Else
                        sVal = CType(CType(Me.DataSource, DataTable).Rows(.Index).Item(Me.DisplayMember), String)
                        .Graphics.DrawString(sVal, Me.Font, myBrush, rectangle, sf)
                    End If
                End If

            Else

                If .BackColor.Equals(Me.BackColor) Then
                    myBrush = New SolidBrush(Me.ForeColor)
                Else
                    myBrush = New SolidBrush(Me.BackColor)
                End If

                ' For unbound items, strings are drawn as they are, and other objects are drawn
                ' through a public instance property named by DisplayMember.
                MyItem = Me.Items.Item(e.Index)
                Select Case MyItem.GetType
                    Case GetType(String)
                        sVal = CType(MyItem, String)
                    Case Else
                        propInfo = MyItem.GetType.GetProperty(Me.DisplayMember, _
                        BindingFlags.Instance Or BindingFlags.Public Or _
                        BindingFlags.GetProperty)
                        If Not propInfo Is Nothing Then
                            sVal = CType(propInfo.GetValue(MyItem, Nothing), String)
                        Else
                            sVal = Nothing
                        End If
                End Select
                .Graphics.DrawString(sVal, Me.Font, myBrush, rectangle, sf)
            End If

            ' A brush is created for each item, so it is released here after each draw.
            If Not myBrush Is Nothing Then myBrush.Dispose()
        End With
    End Sub

    Private Sub OnImageListRecreate(ByVal sender As Object, ByVal e As EventArgs)
        Me.Invalidate()
    End Sub
#End Region

#Region "Méthodes de gestion de la taille, et du dessin"
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
        MyBase.OnMeasureItem(e)
        ' Every item is measured at a fixed 30 by 200, whatever its image or text.
        e.ItemHeight = 30
        e.ItemWidth = 200
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        Dim textoffset As Integer

        ' The background is drawn before the index check, so the control still shows its
        ' background when no item is being drawn (index -1).
        e.DrawBackground()
        If e.Index = -1 Then Exit Sub

        If Me.ImageItemVisible Then
            textoffset = Me.DrawImageItem(e.Graphics, e.Bounds, e.Index)
        Else
            textoffset = 2
        End If
        Me.DrawItemText(e, textoffset)
    End Sub
#End Region

End Class
