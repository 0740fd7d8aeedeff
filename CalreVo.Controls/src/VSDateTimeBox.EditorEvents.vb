' Editor events for a date-and-time control made of a date text box and a time text box, plus the
' helpers behind its popup menu and calendar. The Validating and Validated events of both boxes
' feed the control's own Validating, ValidatingValue and Validated events only once focus leaves
' both boxes, so moving between them is not seen from outside. Data binding treats 1/1/1900 as the
' empty date, turning it to and from DBNull. The popup menu handlers mark items in LightGreen and
' set the renderer flag that the nested renderer reads when painting.
Option Explicit On
Option Infer On

Imports CalreVo.Win32
Imports CalreVo.Win32.VSAPI
Imports CalreVo.Win32.VSHelpers
Imports CalreVo.Text
Imports System.Windows.Forms.Design
Imports CalreVo.Principales
Imports CalreVo.Sql
Imports CalreVo.WinForms

Partial Public Class VSDateTimeBox
    Inherits UserControl

#Region " Variables Membres "

#End Region

#Region " Événements "

    Private Sub OnEditorEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeTextBox.GotFocus
        ' A read-only time box passes focus straight to the next control on the form; any error
        ' during that move is ignored.
        If TimeTextBox.ReadOnly Then
            Try
                ParentForm.SelectNextControl(Me, True, True, True, True)
                ParentForm.ActiveControl.Focus()
            Catch ex As Exception
            End Try
        ElseIf _dataType = eDateTimeBoxDataType.DateTime AndAlso
            _dateValue.Date = #1/1/1900# Then
            ' For the DateTime type, a date equal to 1/1/1900 counts as empty, so the time box is
            ' skipped as well.
            ParentForm.SelectNextControl(Me, True, True, True, True)
            ParentForm.ActiveControl.Focus()
        ElseIf _selectOnFocus Then
            TimeTextBox.SelectAll()
        End If
    End Sub

    Private Sub RaiseValidatingText(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DateTextBox.Validating
        Dim ei As VSCancelEventArgs
        Dim eh As VSCancelEventHandler
        Dim v As Object = Nothing
        ' Focus moving to the sibling time box still checks the value, but not yet its range. The
        ' range and the outside handlers are checked only when focus leaves both boxes.
        Dim bActive As Boolean = Me.ActiveControl Is TimeTextBox
        ' TryValidateValue gets True for its first argument only when focus is leaving the pair;
        ' on failure focus stays in the date box.
        If TryValidateValue(Not bActive, v) = False Then
            e.Cancel = True
        ElseIf bActive Then
        Else
            ' The plain Validating handlers run first; if one of them cancels, ValidatingValue is
            ' not raised.
            Dim validatingHandler As System.ComponentModel.CancelEventHandler = ValidatingEvent
            If validatingHandler Is Nothing Then
            Else
                validatingHandler(sender, e)
            End If
            If e.Cancel = True Then
            Else
                ' ValidatingValue receives the value that TryValidateValue returned, and its
                ' Cancel decides the final result.
                ei = New VSCancelEventArgs(e.Cancel, v)
                eh = ValidatingValueEvent
                If eh Is Nothing Then
                Else
                    eh(Me, ei)
                End If
                e.Cancel = ei.Cancel
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule as for the date box with the roles swapped: when focus moves to the date box, only
    ''' the value check runs here.
    ''' </summary>
    Private Sub RaiseValidatingEndBox(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TimeTextBox.Validating
        Dim ei As VSCancelEventArgs
        Dim eh As VSCancelEventHandler
        Dim v As Object = Nothing
        Dim bActive As Boolean = Me.ActiveControl Is DateTextBox
        If TryValidateValue(Not bActive, v) = False Then
            e.Cancel = True
        ElseIf bActive Then
        Else
            Dim validatingHandler As System.ComponentModel.CancelEventHandler = ValidatingEvent
            If validatingHandler Is Nothing Then
            Else
                validatingHandler(sender, e)
            End If
            If e.Cancel = True Then
            Else
                ei = New VSCancelEventArgs(e.Cancel, v)
                eh = ValidatingValueEvent
                If eh Is Nothing Then
                Else
                    eh(Me, ei)
                End If
                e.Cancel = ei.Cancel
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validated is raised for the whole control only when focus does not move into the time box,
    ''' so a move between the boxes raises nothing.
    ''' </summary>
    Private Sub NotifyFirstBoxLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTextBox.Validated
        If Me.ActiveControl IsNot TimeTextBox Then
            Dim eh As EventHandler = ValidatedEvent
            If eh Is Nothing Then
            Else
                eh(Me, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the date box case: no Validated when focus moves on to the date box.
    ''' </summary>
    Private Sub NotifySecondBoxLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeTextBox.Validated
        If Me.ActiveControl IsNot DateTextBox Then
            Dim eh As EventHandler = ValidatedEvent
            If eh Is Nothing Then
            Else
                eh(Me, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the first base item, then sends keystrokes from the string table at most three
    ''' times; a _repeatCount of 5 gives 3 sends and 0 gives none.
    ''' </summary>
    Private Sub HighlightPopupMenu(ByVal sender As Object, ByVal e As EventArgs)
        If _firstMenuItemBase Is Nothing Then
        Else
            Dim firstItem As ToolStripItem = _firstMenuItemBase
            firstItem.Select()
            If _repeatCount > 0 Then
                For i As Integer = 1 To Math.Min(3, _repeatCount)
                    SendKeys.SendWait(StringTable.cmj(35636))
                Next
                SendKeys.Flush()
            End If
        End If
        If _highlightedItem Is Nothing Then
        Else
            ' LightGreen is the colour that cms_Renderer checks for, so this item stays filled
            ' green whatever its selection state.
            _highlightedItem.BackColor = Color.LightGreen
        End If
        ' Setting the flag stops the renderer from painting selected items white once the menu is
        ' set up.
        CType(ContextMenu.Renderer, cms_Renderer).cms_Ouvert = True
    End Sub

    ''' <summary>
    ''' Goes through the time box's validation rules, where focus moving into the date box skips the
    ''' range and outside handlers.
    ''' </summary>
    Private Sub OnBeforeValidate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        RaiseValidatingEndBox(sender, e)
    End Sub

    Private Sub OnMenuMouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim cm As ContextMenuStrip = CType(sender, ContextMenuStrip)
        If cm IsNot Nothing Then
            ' Scrolling is handled only when the menu has three or more items.
            Select Case cm.Items.Count
                Case Is >= 3
                    Dim scrollUp As Boolean = (e.Delta > 0)
                    ' The items under the top and bottom edges of the display area are the ones
                    ' scrolling starts from.
                    Dim mniTop As ToolStripItem = cm.GetItemAt(cm.DisplayRectangle.Left, cm.DisplayRectangle.Top + cm.Padding.Top)
                    Dim mniBottom As ToolStripItem = cm.GetItemAt(cm.DisplayRectangle.Left, cm.DisplayRectangle.Bottom + cm.Padding.Bottom)
                    cm.Select()
                    Select Case scrollUp
                        Case True
                            ' Scrolling up stops once _previousMenuItem is at the top; otherwise
                            ' the top item is selected and a keystroke is sent.
                            If mniTop Is _previousMenuItem Then
                            Else
                                mniTop.Select()
                                SendKeys.SendWait(StringTable.cmj(35597))
                                SendKeys.Flush()
                            End If
                        Case Else
                            ' Scrolling down stops once _clearMenuItem is at the bottom.
                            If mniBottom Is _clearMenuItem Then
                            Else
                                mniBottom.Select()
                                SendKeys.SendWait(StringTable.cmj(35592))
                                SendKeys.Flush()
                            End If
                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' DBNull and text that is not a date both become 1/1/1900; a valid date string is converted
    ''' with CDate.
    ''' </summary>
    Private Sub OnParseValue(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If IsDBNull(e.Value) Then
            e.Value = #1/1/1900#
        ElseIf TypeOf e.Value Is String Then
            If IsDate(e.Value) = True Then
                e.Value = CDate(e.Value)
            Else
                e.Value = #1/1/1900#
            End If
        End If
    End Sub

    Private Sub OnFormatValue(ByVal sender As Object, ByVal e As ConvertEventArgs)
        ' The 1/1/1900 empty date is sent back as DBNull; other dates become text through
        ' FormatDate only when a String is asked for.
        If e.Value = #1/1/1900# Then
            e.Value = DBNull.Value
        ElseIf e.DesiredType Is GetType(String) Then
            e.Value = FormatDate(CDate(e.Value))
        End If
    End Sub

    ''' <summary>
    ''' For non-Date types a midnight calendar pick keeps the typed time: if TryParseTimeInput gives
    ''' 90, a pick of 3/5/2021 00:00 becomes 01:30 on that day.
    ''' </summary>
    Private Sub OnDateRangeChanged(ByVal sender As Object, ByVal e As DateRangeEventArgs)
        Dim iMinutes As Integer = 0
        Dim dt As DateTime = e.Start
        Select Case _dataType
            Case eDateTimeBoxDataType.Date
            Case Else
                If dt.TimeOfDay = TimeSpan.Zero Then
                    If TryParseTimeInput(iMinutes) = True Then
                        dt = dt.AddMinutes(iMinutes)
                    End If
                End If
        End Select
        SetDate(dt)
    End Sub

#End Region

#Region " Membres cms_Renderer "

    ''' <summary>
    ''' Menu renderer that paints LightGreen items green and, while cms_Ouvert is False, paints
    ''' selected items white.
    ''' </summary>
    Public Class cms_Renderer : Inherits ToolStripProfessionalRenderer

        Private _isMenuOpen As Boolean

        Public Sub New()
            Me.cms_Ouvert = False
        End Sub

        Public Property cms_Ouvert() As Boolean
            Get
                Return Me._isMenuOpen
            End Get
            Set(ByVal v As Boolean)
                Me._isMenuOpen = v
            End Set
        End Property

        Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
            ' The item's own LightGreen colour takes precedence over the selection state and over
            ' the flag.
            If e.Item.BackColor = Color.LightGreen Then
                Dim cc As Color
                cc = e.Item.BackColor
                Dim rectTmp As New Rectangle(Point.Empty, e.Item.Size)
                Using br As New SolidBrush(cc)
                    e.Graphics.FillRectangle(br, rectTmp)
                End Using
            ElseIf Me._isMenuOpen = False AndAlso
                e.Item.Selected = True Then
                ' While the flag is False a selected item is filled white, so no selection
                ' highlight is drawn.
                Dim cc As Color
                cc = Color.White
                Dim rectTmp As New Rectangle(Point.Empty, e.Item.Size)
                Using br As New SolidBrush(cc)
                    e.Graphics.FillRectangle(br, rectTmp)
                End Using
            Else
                ' In every other case the standard professional look is used.
                MyBase.OnRenderMenuItemBackground(e)
            End If
        End Sub

    End Class

#End Region

End Class
