' Defines the event argument types and delegates that the code-and-label picker raises, and
' handles keyboard, focus and mouse input from its code and label text boxes. Entering or clicking
' either box records which box has focus. When _autoCheck is set, it also marks the control
' selected by checking SelectRadioButton, whose state OnCheckBoxCheckedChanged passes to
' UpdateSelection. Text typed in the code box is copied to BoxText and relayed as TextChanged only
' for the String data type. F7 and F8 in either box run the right and left button actions, which
' open the picker or raise Affiche_Code with the current code and label. A mouse press followed by
' a release checks the radio button, and the two handlers share the press flag.
Partial Public Class VsCodeLibellePicker
    Inherits System.Windows.Forms.UserControl

#Region "Classes événement"

    ''' <summary>
    ''' Carries a code and, optionally, its label; the one-argument constructor sets Libelle to an
    ''' empty string rather than Nothing, so handlers can use it without a null check.
    ''' </summary>
    Public Class eventCodeLibelle : Inherits EventArgs
        Private _codeValue As String
        Private _libelleValue As String

        Public ReadOnly Property Code() As String
            Get
                Return _codeValue
            End Get
        End Property

        Public ReadOnly Property Libelle() As String
            Get
                Return Me._libelleValue
            End Get
        End Property

        Public Sub New(ByVal p_strCode As String)
            MyBase.New()
            Me._codeValue = p_strCode
            Me._libelleValue = String.Empty
        End Sub

        Public Sub New(ByVal p_strCode As String, ByVal p_strLibelle As String)
            MyBase.New()
            Me._codeValue = p_strCode
            Me._libelleValue = p_strLibelle
        End Sub

    End Class

    ''' <summary>
    ''' Carries a code and label to handlers that may ask to cancel a pending change.
    ''' </summary>
    Public Class eventCancelCodeLibelle : Inherits EventArgs

        Private _codeValue As String
        Private _libelleValue As String
        ''' <summary>
        ''' Handlers set this public field to request cancellation; because the constructor copies
        ''' the Boolean, the outcome is read from this field and not from the variable passed ByRef.
        ''' </summary>
        Public blnCancel As Boolean

        Public ReadOnly Property Code() As String
            Get
                Return _codeValue
            End Get
        End Property

        Public ReadOnly Property Libelle() As String
            Get
                Return Me._libelleValue
            End Get
        End Property

        Public Sub New(ByVal p_strCode As String, ByVal p_strLibelle As String, ByRef p_blnCancel As Boolean)
            MyBase.New()
            Me._codeValue = p_strCode
            Me._libelleValue = p_strLibelle
            blnCancel = p_blnCancel
        End Sub

    End Class

    ''' <summary>
    ''' Argument for a filtering request; Filtre starts empty and is writable, so a handler can
    ''' supply the filter text.
    ''' </summary>
    Public Class eventCodeLibelleFiltrage : Inherits System.EventArgs
        Private _filtreValue As String = String.Empty
        Public Property Filtre() As String
            Get
                Return Me._filtreValue
            End Get
            Set(ByVal Value As String)
                Me._filtreValue = Value
            End Set
        End Property
    End Class

#End Region

#Region " Délégués "

    ''' <summary>
    ''' Every delegate except RightButton2ClickEventHandler takes sender ByRef, so a handler can
    ''' reassign the caller's sender variable; several also take the argument ByRef.
    ''' </summary>
    Public Delegate Sub Affiche_CodeEventHandler(ByRef sender As Object, ByVal e As eventCodeLibelle)
    Public Delegate Sub Avant_Changement_CodeEventHandler(ByRef sender As Object, ByRef e As eventCancelCodeLibelle)
    Public Delegate Sub Changement_CodeEventHandler(ByRef sender As Object, ByRef e As System.EventArgs)
    Public Delegate Sub Demande_FiltrageEventHandler(ByRef sender As Object, ByRef e As eventCodeLibelleFiltrage)
    Public Delegate Sub NouveauCodeLibellePickerEventHandler(ByRef sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub RightButton2ClickEventHandler()
    Public Delegate Sub SelectionEventHandler(ByRef sender As Object, ByVal e As System.EventArgs)

#End Region

#Region " Propriétés "

    Private Structure CodeEntry
        Dim Code As Integer
        Dim FirstText As String
        Dim Flag As Boolean
        Dim SecondText As String
        Dim ThirdText As String
        Dim FourthText As String
        Dim FifthText As String
    End Structure

    Private Structure FilterEntry
        Dim Number As Integer
        Dim Libelle As String
        Dim Caption As String
        Dim Prefix As String
        Dim Suffix As String
        Dim Description As String
        Dim Hint As String
        Dim Tooltip As String
        Dim Footer As String
    End Structure

#Region " Variables privées pour gestion propriétés "


#End Region

#End Region

#Region " Evènements "

#Region " Evènements partagés gestion par le code ou par la conception "

    ' Evènement exécuté quand le focus entre dans le contrôle 

    Protected Overridable Sub txt_Code_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles CodeTextBox.Enter
        ' With _selectOnFocus set, entering the code box selects the whole text so typing replaces it.
        If Me._selectOnFocus Then
            Me.SelectAll()
        End If
        ' Set on both Enter and Click and cleared only in OnCodeTextLeave, so it tracks whether
        ' the code box currently holds focus.
        Me._codeTextFocused = True
        ' Both _isSelected and the radio button are set here, the same steps the click handler and
        ' the label handlers repeat.
        If Me._autoCheck Then
            Me._isSelected = True
            Me.SelectRadioButton.Checked = True
        End If

    End Sub

    Protected Overridable Sub txt_Code_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CodeTextBox.Click
        If Me._selectOnFocus Then
            Me.SelectAll()
        Else
            ' Without _selectOnFocus, the click is raised as the control's own Click for the form to
            ' handle.
            Me.OnClick(e)
        End If
        Me._codeTextFocused = True
        If Me._autoCheck Then
            Me._isSelected = True
            Me.SelectRadioButton.Checked = True
        End If

    End Sub

#End Region

#Region " Evènements de la conception  "

    Private Sub OnCheckBoxCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Forwards the radio button's current state, checked or not, to UpdateSelection.
        Me.UpdateSelection(Me.SelectRadioButton.Checked)
    End Sub

#End Region

#End Region

    ' Evènement exécuté quand le Text de la textbox est modifié

    ''' <summary>
    ''' Keeps the stored value in step with the typed text.
    ''' </summary>
    Private Sub ApplyCodeText(ByVal p_Text As String)
        ' Assigns through the BoxText property only when the text differs from the backing field,
        ' so an unchanged value does not rerun the property's setter.
        If _BoxText <> p_Text Then
            BoxText = p_Text
        End If
    End Sub

    Private Sub HandleDataTypeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CodeTextBox.TextChanged

        Dim MesEventHandler As System.EventHandler
        ' Only the String data type syncs BoxText and raises TextChanged; for any other _dataType,
        ' edits in the code box produce neither here.
        If Me._dataType = eTextBoxDataType.String Then
            Me.ApplyCodeText(Me.CodeTextBox.Text)
            ' The handler is copied to a local first, so a handler removed between the null check
            ' and Invoke cannot cause a call on Nothing.
            MesEventHandler = Me.TextChangedEvent
            If MesEventHandler IsNot Nothing Then
                MesEventHandler.Invoke(Me, e)
            End If
        End If

    End Sub

    Private Sub OnCodeTextLeave(ByVal sender As Object, ByVal e As EventArgs) Handles CodeTextBox.Leave
        Me._codeTextFocused = False
    End Sub

    Private Sub OnLibelleGotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles LabelTextBox.GotFocus
        ' _labelTextFocused stays true only while the label box has focus; leaving it clears the
        ' flag.
        Me._labelTextFocused = True
        If Me._autoCheck Then
            Me._isSelected = True
            Me.SelectRadioButton.Checked = True
        End If
    End Sub

    Private Sub OnLibelleClick(ByVal sender As Object, ByVal e As EventArgs) Handles LabelTextBox.Click
        Me._labelTextFocused = True
        If Me._autoCheck Then
            Me._isSelected = True
            Me.SelectRadioButton.Checked = True
        End If
    End Sub

    Private Sub OnLibelleLeave(ByVal sender As Object, ByVal e As EventArgs) Handles LabelTextBox.Leave
        Me._labelTextFocused = False
    End Sub

    Private Sub HandleKeyDown2(ByVal sender As Object, ByVal e As KeyEventArgs) Handles CodeTextBox.KeyDown, LabelTextBox.KeyDown
        ' Both keys are marked handled whatever the button state, so the text box never processes
        ' F7 or F8; other keys pass through untouched.
        Select Case e.KeyCode

            Case Keys.F7
                ' vbkeyF7
                Me.f_Action_RbtnClic()
                e.Handled = True
            Case Keys.F8
                ' vbkeyF8
                Me.f_Action_LbtnClic()
                e.Handled = True

        End Select
    End Sub

    Protected Sub f_Action_LbtnClic()
        ' F8 does nothing unless both _leftButtonVisible and _leftButtonEnabled are set. The event then carries
        ' the current code and label.
        If Me._leftButtonVisible Then
            If Me._leftButtonEnabled Then
                Dim MonHandler As Affiche_CodeEventHandler = Me.Affiche_CodeEvent
                If MonHandler IsNot Nothing Then
                    ' GetCode and GetLibelle are read at the moment of the key press, so the event
                    ' carries the values as they are then.
                    MonHandler.Invoke(Me, New eventCodeLibelle(Me.GetCode(), Me.GetLibelle()))
                End If
            End If
        End If
    End Sub

    Protected Sub f_Action_RbtnClic()
        ' F7 opens the picker only when both _rightButtonVisible and _rightButtonEnabled are true; otherwise the key
        ' is still swallowed.
        If Me._rightButtonVisible Then
            If Me._rightButtonEnabled Then
                Me.ShowPicker()
            End If
        End If
    End Sub

    Private Sub HandleMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A press arms the check only when _selectionnable is set and the control is not loading.
        If Me._selectionnable Then
            If Not Me._isLoading Then
                Me._selectionPressed = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a release that follows an armed press checks the button, and the flag is cleared first,
    ''' so one press gives one check; a press made during loading leaves the flag false, and the
    ''' release then does nothing.
    ''' </summary>
    Private Sub HandleMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me._selectionPressed Then
            Me._selectionPressed = False
            Me.SelectRadioButton.Checked = True
        End If
    End Sub

End Class
