''' <summary>
''' Tab page that keeps a display state, a specific colour and an original index for the owning tab
''' control to use when it draws or reorders tabs. Its visibility is held in its own flag and
''' reported through the VisibilityChange event instead of hiding the control. Setting TabState or
''' CouleurSpecifique repaints the parent, so the tab header shows the change straight away.
''' </summary>
Public Class VSCustomTabPage

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

#Region " Evènements"
    Public Delegate Sub VisibilityChangeEventHandler(ByRef sender As Object, ByVal p_blnVisible As Boolean)
    Public Event VisibilityChange As VisibilityChangeEventHandler
#End Region

#Region " Propriétés "
    Public Enum eTabState
        [Default] = 0
        Information = 1
        Warning = 2
        Alert = 3
    End Enum

    Private _TabState As eTabState = eTabState.Default
    Public Property TabState() As eTabState
        Get
            Return _TabState
        End Get
        Set(ByVal Value As eTabState)
            _TabState = Value
            ' Repainting the parent redraws the tab headers with the new state. A page not yet
            ' added to a parent only stores the value.
            If (Me.Parent IsNot Nothing) Then Me.Parent.Refresh()
        End Set
    End Property
    Private __blnVisible As Boolean = True
    ''' <summary>
    ''' Shadows replaces the base property by name only, so code that reaches the page through a
    ''' Control or TabPage reference still uses the base Visible and raises no event.
    ''' </summary>
    Public Shadows Property Visible() As Boolean
        Get
            Return __blnVisible
        End Get
        Set(ByVal value As Boolean)
            ' A tab page cannot hide its own tab, so the owner hears the change and shows or removes
            ' the page.
            If __blnVisible <> value Then
                __blnVisible = value
                RaiseEvent VisibilityChange(Me, value)
            End If
        End Set
    End Property

    Private _ReadOnly As Boolean = False
    Public Property [ReadOnly]() As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(ByVal value As Boolean)
            If _ReadOnly <> value Then
                _ReadOnly = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value -1 marks a page with no recorded position. The attribute keeps the designer from
    ''' writing this value into form code.
    ''' </summary>
    Private _OriginalIndex As Integer = -1
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property OriginalIndex() As Integer
        Get
            Return _OriginalIndex
        End Get
        Set(ByVal value As Integer)
            _OriginalIndex = value
        End Set
    End Property

    ''' <summary>
    ''' The colour is stored as an ARGB integer, so the default of -1 reads back as opaque white
    ''' (all four bytes 255).
    ''' </summary>
    Private __intCouleurSpecifique As Integer = -1
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> Public Property CouleurSpecifique() As Color
        Get
            Return Color.FromArgb(__intCouleurSpecifique)
        End Get
        Set(ByVal value As Color)
            __intCouleurSpecifique = value.ToArgb
            If (Me.Parent IsNot Nothing) Then Me.Parent.Refresh()
        End Set
    End Property
#End Region

End Class
