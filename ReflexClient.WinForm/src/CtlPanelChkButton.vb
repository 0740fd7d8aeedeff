''' <summary>
''' Lets a host switch off the panel's checkbox and three buttons one at a time, and read back which
''' are still active. Every flag starts True. Each Deactivate method clears its flag and changes its
''' control: it hides a button, or makes the checkbox read-only and unchecked. No member sets a flag
''' back to True, so a deactivation lasts for the object's lifetime. Id is independent of the flags.
''' </summary>
Public Class CtlPanelChkButton

    Private _CheckBox_Active As Boolean = True
    Private _Button1_Active As Boolean = True
    Private _Button2_Active As Boolean = True
    Private _Button3_Active As Boolean = True

    Public Property Id As Integer

    Public ReadOnly Property CheckBox_Active() As Boolean
        Get
            Return _CheckBox_Active
        End Get
    End Property

    Public ReadOnly Property Button1_Active() As Boolean
        Get
            Return _Button1_Active
        End Get
    End Property

    Public ReadOnly Property Button2_Active() As Boolean
        Get
            Return _Button2_Active
        End Get
    End Property

    Public ReadOnly Property Button3_Active() As Boolean
        Get
            Return _Button3_Active
        End Get
    End Property

    Public Sub Deactivate_Checkbox()
        _CheckBox_Active = False
        Me.CheckBox.ReadOnly = True
        Me.CheckBox.Checked = False
    End Sub
    Public Sub Deactivate_Button1()
        _Button1_Active = False
        Me.Button1.Visible = False
    End Sub
    Public Sub Deactivate_Button2()
        _Button2_Active = False
        Me.Button2.Visible = False
    End Sub
    Public Sub Deactivate_Button3()
        _Button3_Active = False
        Me.Button3.Visible = False
    End Sub

End Class
