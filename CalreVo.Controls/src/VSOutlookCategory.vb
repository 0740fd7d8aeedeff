' A component that groups buttons on a bar and holds that group's text, layout style, button
' spacing and visibility, along with layout results kept in Friend fields. Each setter stores its
' value and, if the category is attached to a bar, asks that bar to redo its layout, except Text,
' which only repaints the category's item area. The ParentBar setter passes the bar down to the
' button collection and from there to every button, so the category and its buttons point at the
' same bar. LayoutType also rebuilds the string format used for text.
Option Strict On
Imports System.ComponentModel

''' <summary>
''' Represents a container of buttons in a <see cref="VSOutlookBar" /> control.
''' </summary>
<Designer(GetType(CategoryDesigner))> <TypeConverter(GetType(CategoryTypeConverter))> <ToolboxItem(False)> <DesignTimeVisible(False)> Public Class VSOutlookCategory : Inherits Component

    'Members
    Private mOutlookBar As VSOutlookBar
    Private mText As String = "Label"
    Private mButtons As VSOutlookButtonCollection
    Private mLayoutType As CategoryLayoutType = CategoryLayoutType.TextBelow
    Private mButtonSpacing As Integer = 1
    Private mVisible As Boolean = True
    ''' <summary>
    ''' Nothing in this class writes _itemBounds, _contentBounds or _refreshCount, and _stringFormat
    ''' stays Nothing until ResetStringFormat first runs.
    ''' </summary>
    Friend _itemBounds As Rectangle
    Friend _contentBounds As Rectangle
    Friend _stringFormat As StringFormat
    Friend _refreshCount As Integer

    'Constructor
    Public Sub New()
        ' The collection keeps a back-reference to this category, so each button added through it
        ' gets this category as its ParentCategory.
        mButtons = New VSOutlookButtonCollection(Me)
    End Sub

    'Properties

    <DefaultValue(1)> Public Property ButtonSpacing() As Integer
        Get
            Return mButtonSpacing
        End Get
        Set(ByVal Value As Integer)
            ' The valid range is 0 to 20 inclusive: 20 is accepted and 21 throws, leaving the
            ' previous value in place.
            If Value < 0 Or Value > 20 Then
                Throw New ArgumentException("The property value must be between 0 and 20.")
            End If
            mButtonSpacing = Value
            If mOutlookBar Is Nothing Then Exit Property
            mOutlookBar.RefreshLayout()
        End Set
    End Property

    Friend Sub ResetStringFormat()
        ' The previous StringFormat holds a GDI+ resource, so it is disposed before it is
        ' replaced.
        If _stringFormat IsNot Nothing Then _stringFormat.Dispose()
        _stringFormat = New StringFormat()

        With _stringFormat
            ' TextBelow centres text horizontally at the top and allows wrapping; every other
            ' layout left-aligns text, centres it vertically and keeps it on one line, and both
            ' truncate with an ellipsis.
            If mLayoutType = CategoryLayoutType.TextBelow Then
                .Alignment = StringAlignment.Center
                .LineAlignment = StringAlignment.Near
            Else
                .Alignment = StringAlignment.Near
                .LineAlignment = StringAlignment.Center
                .FormatFlags = StringFormatFlags.NoWrap
            End If
            .Trimming = StringTrimming.EllipsisCharacter
        End With
    End Sub

    ''' <summary>
    ''' Content serialization makes the designer write out the buttons inside this read-only
    ''' collection instead of assigning a new collection.
    ''' </summary>
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> Public ReadOnly Property Buttons() As VSOutlookButtonCollection
        Get
            Return mButtons
        End Get
    End Property

    <DefaultValue(GetType(CategoryLayoutType), "TextBelow")> Public Property LayoutType() As CategoryLayoutType
        Get
            Return mLayoutType
        End Get
        Set(ByVal Value As CategoryLayoutType)
            mLayoutType = Value
            ' The format is rebuilt before the bar's layout refresh, so that refresh already uses
            ' the new alignment.
            ResetStringFormat()
            If mOutlookBar Is Nothing Then Exit Property
            mOutlookBar.RefreshLayout()
        End Set
    End Property

    Friend Property ParentBar() As VSOutlookBar
        Get
            Return mOutlookBar
        End Get
        Set(ByVal Value As VSOutlookBar)
            mOutlookBar = Value
            ' Passing the bar to the collection sets it on every button the collection holds.
            mButtons.OwnerBar = Value
        End Set
    End Property

    <DefaultValue("Label"), Description("The text contained in the item."), Localizable(True)> Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal Value As String)
            mText = Value
            If ParentBar Is Nothing Then Exit Property
            ' Unlike the other setters this does not call RefreshLayout; only the category's own item
            ' area is repainted.
            ParentBar.Invalidate(_itemBounds)
        End Set
    End Property

    <Category("Category"), Description("Indicates whether the category is visible."), DefaultValue(True)> Public Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal Value As Boolean)
            ' A visibility change alters which categories the bar lays out, so the bar's whole
            ' layout is refreshed.
            mVisible = Value
            If mOutlookBar Is Nothing Then Exit Property
            mOutlookBar.RefreshLayout()
        End Set
    End Property

End Class
