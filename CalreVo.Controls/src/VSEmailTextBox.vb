''--------------------------------------------------------------
''CLASS pour contrôler les saisies d'email
''--------------------------------------------------------------
Public Class VSEmailTextBox
    Inherits VSTextBox
    Private _ShowMessageBoxOnError As Boolean = True
    ''' <summary>
    ''' Shared by every instance, so assigning Msg_IncorrectEmail changes the error message for all
    ''' email boxes, including ones already created.
    ''' </summary>
    Private Shared Msg_IncorrectEmailField As String = StringTable.cmj(46268)

    ''--------------------------------------------------------------
    ''determines if an errormessage-box will be displayed
    ''when check isn't right
    ''------------------------------------------------------------------
    <System.ComponentModel.DefaultValue(True), System.ComponentModel.Category("Box"),
        System.ComponentModel.Description("indique si un messagebox doit etre affiché en cas d'erreur de saisie.")>
    Public Property ShowMessageBoxOnError() As Boolean
        Get
            Return Me._ShowMessageBoxOnError
        End Get
        Set(ByVal value As Boolean)
            Me._ShowMessageBoxOnError = value
        End Set
    End Property

    'Attribute Ajoute pour eviter que la propriété apparaissent dans l'éditeur de propriété 
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shared Property Msg_IncorrectEmail() As String
        Get
            Return Msg_IncorrectEmailField
        End Get
        Set(ByVal value As String)
            Msg_IncorrectEmailField = value
        End Set
    End Property


#Region "Functions"
    Protected Overrides Function f_Valider_Saisie(ByVal p_Text As String) As Boolean
        ' Passes Nothing for p_Value, so the accepted text that the two-argument overload returns
        ' through it is discarded.
        Return (Me.f_Valider_Saisie(p_Text, Nothing))
    End Function

    Protected Overrides Function f_Valider_Saisie(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        ' A new case-insensitive Regex is built on each call from the pattern held in
        ' StringTable.cmj(46210).
        Dim v_regEx As New System.Text.RegularExpressions.Regex(StringTable.cmj(46210),
                System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        ' Emptiness is judged on the trimmed text, so "  " counts as empty and is accepted without
        ' any pattern check, while the pattern is tested against the untrimmed text.
        Dim l_count As Integer = p_Text.Trim().Length
        Dim l_notempty As Boolean = (l_count > 0)

        ''check if format equals : XX@XX.XX
        If l_notempty Then
            If v_regEx.IsMatch(p_Text) = False Then
                Me.InnerBox.Select(0, Me.InnerBox.Text.Length)
                ' On a mismatch, the box is either tinted LightSalmon silently or a message box
                ' titled with LabelText is shown; either way the text is left selected for
                ' retyping.
                If Not (Me._ShowMessageBoxOnError) Then
                    Me.InnerBox.Select(0, Me.InnerBox.Text.Length)
                    Me.BoxBackColor = Color.LightSalmon
                Else
                    MsgBox(Msg_IncorrectEmailField, MsgBoxStyle.Exclamation, Me.LabelText)
                End If
                ' Returns False before BoxText is touched, so the previously accepted value is
                ' kept.
                Me.LbtnEnabled = False
                Return (False)
            End If

            Me.LbtnEnabled = True
        Else
            Me.LbtnEnabled = False
        End If

        ' Reached only for matching or empty input, and clears any error tint left by an earlier
        ' failed check.
        Me.BoxBackColor = SystemColors.Window

        ' When the text is unchanged, p_Value keeps whatever the caller passed in and nothing is
        ' written to the inner box.
        If Me.BoxText = p_Text Then
            Return (True)
        End If

        Me.BoxText = p_Text
        Me.InnerBox.Text = Me.BoxText
        p_Value = p_Text

        Return (True)
    End Function
#End Region


End Class
