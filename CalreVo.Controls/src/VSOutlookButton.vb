' Holds the state of one button on a VSOutlookBar: text, image index, enabled, visible and pushed
' flags, plus a free Tag. Each button knows its bar and category through friend properties.
' Setters that change its appearance ask the bar to repaint or re-lay out, but only when a bar is
' attached. The friend rectangles hold layout areas that the designer reads for hit testing.
Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Hidden from the toolbox and the component tray; VSOutlookButtonConverter lets designer code
''' serialization recreate it through its parameterless constructor.
''' </summary>
<TypeConverter(GetType(VSOutlookButtonConverter)), ToolboxItem(False), DesignTimeVisible(False)> _
Public Class VSOutlookButton
    Inherits Component
    ''' <summary>
    ''' Nothing until ParentBar is assigned, and every setter that touches the bar checks for this
    ''' first.
    ''' </summary>
    Private _bar As VSOutlookBar
    Private _category As VSOutlookCategory
    Private _text As String = StringTable.cmj(41728)
    ''' <summary>
    ''' Starts at -1, which matches DefaultValue(-1) on ImageIndex, so an untouched index is not
    ''' serialized.
    ''' </summary>
    Private _imageIndex As Integer = -1
    Private _pushed As Boolean = False
    Private _tag As Object
    Private _enabled As Boolean = True
    Private _visible As Boolean = True
    Friend _bounds As Rectangle
    ''' <summary>
    ''' _imageBounds and _hitBounds are read by OutlookBarDesigner.GetHitTest for the buttons of the
    ''' selected category.
    ''' </summary>
    Friend _imageBounds As Rectangle
    Friend _hitBounds As Rectangle
    Friend _textBounds As Rectangle
    Public Event Click()
    <Browsable(False)> _
    Public Property Tag() As Object
        Get
            Return _tag
        End Get
        Set(value As Object)
            _tag = value
        End Set
    End Property
    <Category("Bouton"), Description("Indicates whether the button is enabled."), DefaultValue(True)> _
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            _enabled = value
            ' Enabled and Pushed only repaint the button's own rectangle, while Visible, Text and
            ' ImageIndex go through the bar's RefreshLayout.
            If _bar IsNot Nothing Then _bar.Invalidate(_bounds)
        End Set
    End Property
    <Category("Bouton"), Description("Indicates whether the button is visible."), DefaultValue(True)> _
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(value As Boolean)
            _visible = value
            If _bar IsNot Nothing Then _bar.RefreshLayout()
        End Set
    End Property
    <Category("Bouton"), DefaultValue(False), Description("Indicates whether the button appears in a toggled state.")> _
    Public Property Pushed() As Boolean
        Get
            Return _pushed
        End Get
        Set(value As Boolean)
            _pushed = value
            If _bar IsNot Nothing Then _bar.Invalidate(_bounds)
        End Set
    End Property
    ''' <summary>
    ''' Click is raised even when there is no bar or the button is already pushed. Only an unpushed
    ''' button on a bar is handed to PushButton.
    ''' </summary>
    Public Sub [Select]()
        If _bar IsNot Nothing Then
            If Not _pushed Then
                _bar.PushButton(Me)
            End If
        End If
        RaiseEvent Click()
    End Sub
    ''' <summary>
    ''' Assigning only stores the reference; no repaint or layout happens here.
    ''' </summary>
    Friend Property ParentBar() As VSOutlookBar
        Get
            Return _bar
        End Get
        Set(value As VSOutlookBar)
            _bar = value
        End Set
    End Property
    Friend Property ParentCategory() As VSOutlookCategory
        Get
            Return _category
        End Get
        Set(value As VSOutlookCategory)
            _category = value
        End Set
    End Property
    <DefaultValue("Button"), Description("The text contained in the item."), Localizable(True)> _
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = value
            If ParentBar IsNot Nothing Then ParentBar.RefreshLayout()
        End Set
    End Property
    <Browsable(False)> _
    Public ReadOnly Property ImageList() As ImageList
        Get
            ' Follows the bar's ImageList, so it is Nothing while the button has no bar.
            Return If(_bar IsNot Nothing, _bar.ImageList, Nothing)
        End Get
    End Property
    <Category("Bouton"), DefaultValue(-1), TypeConverter(GetType(ImageIndexConverter)), Editor("System.Windows.Forms.Design.ImageIndexEditor", GetType(UITypeEditor))> _
    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
        Set(value As Integer)
            _imageIndex = value
            ' Guards on _bar but calls through ParentBar, which returns the same field.
            If _bar IsNot Nothing Then ParentBar.RefreshLayout()
        End Set
    End Property
End Class
