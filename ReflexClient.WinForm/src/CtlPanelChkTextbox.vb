''' <summary>
''' Pairs a checkbox with a textbox that is enabled only while the box is checked. Any check or text
''' change sets Changed, which callers may reset. Only the parameterless constructor unchecks the
''' box and disables the textbox. The keyed constructor names the control after p_Key.
''' </summary>
Public Class CtlPanelChkTextbox

    Private _Changed As Boolean

    Public Sub New()
        InitializeComponent()
        Me.CheckBox1.Checked = False
        Me.TextBox1.Enabled = False
    End Sub

    Public Property Changed() As Boolean
        Get
            Return _Changed
        End Get
        Set(ByVal Value As Boolean)
            _Changed = Value
        End Set
    End Property

    Public Sub New(ByVal p_Key)

        InitializeComponent()
        Me.Name = p_Key
        Me._Changed = False

    End Sub

    Private Sub VsCheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Me.TextBox1.Enabled = Me.CheckBox1.Checked
        _Changed = True
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        _Changed = True
    End Sub
End Class
