' Prints a form's data-entry controls onto a print page by redrawing each one with GDI+, and
' separately checks that every VSTextBox in a control tree passed its entry validation.
' Imprimer_Controles_DataBox is the entry point: it stores the page's PrintPageEventArgs in
' evtArgs, then the recursive walker sends each visible control, by type, to a drawing method that
' reads Graphics from that field. Each position is the page origin plus the control's Left and
' Top, added up through nested containers and used with no scaling. The captioned controls share
' one layout: a caption in the first BoxLeft pixels, an optional underline, a "(" glyph just
' before the value, then the value text.
Imports Forms = System.Windows.Forms

Public Class VSCtlManager
    ''' <summary>
    ''' Page event for the print call in progress, set only by Imprimer_Controles_DataBox. Every
    ''' drawing method reads Graphics from it, so calling one of them before that entry point throws
    ''' NullReferenceException. Each new call overwrites it, so an instance draws onto one page at a
    ''' time.
    ''' </summary>
    Private evtArgs As Printing.PrintPageEventArgs

    ''' <summary>
    ''' Walks one control collection in order and draws each visible control at p_Origine plus its
    ''' own Left and Top. The first matching TypeOf branch wins, so the order of the checks decides
    ''' which drawing method a control gets.
    ''' </summary>
    Public Sub f_Imprimer_Collection_Controles_DataBox(ByVal p_Controls As Forms.Control.ControlCollection, ByVal p_Origine As Point, ByVal p_Imprimer_Labels As Boolean)

        For Each ctlParcours As Forms.Control In p_Controls

            ' An invisible control is skipped together with all of its children, so hidden panels
            ' print nothing.
            If ctlParcours.Visible = True Then

                If TypeOf ctlParcours Is Label Then
                    ' Plain labels print only when the caller asks for them; otherwise they are
                    ' skipped silently.
                    If p_Imprimer_Labels Then
                        Imprimer_Controle_Label(ctlParcours, p_Origine)
                    End If
                ElseIf TypeOf ctlParcours Is VSTextBox Then
                    Imprimer_Controle_VSTextBox(ctlParcours, p_Origine)
                ElseIf TypeOf ctlParcours Is VSDateTimeBox Then
                    Imprimer_Controle_VSDataDateTimeBox(ctlParcours, p_Origine)
                ElseIf TypeOf ctlParcours Is VSComboBox Then
                    Imprimer_Controle_VSDataComboBox(ctlParcours, p_Origine)
                ElseIf TypeOf ctlParcours Is VSCheckBox Then
                    Imprimer_Controle_VSDataCheckBox(ctlParcours, p_Origine)
                ElseIf TypeOf ctlParcours Is VSNotePad Then
                    Imprimer_Controle_VSNotePad(ctlParcours, p_Origine)
                Else
                    ' Any other control is treated as a container. Its children are drawn relative
                    ' to it: with origin (50,100) and a panel at Left 10, Top 20, the recursion
                    ' uses origin (60,120). Controls of the listed types are never entered, and an
                    ' unknown control with no children draws nothing.
                    If ctlParcours.HasChildren Then
                        Dim ptOrigine = New Point(p_Origine.X + ctlParcours.Left, p_Origine.Y + ctlParcours.Top)
                        f_Imprimer_Collection_Controles_DataBox(ctlParcours.Controls, ptOrigine, p_Imprimer_Labels)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws a label as a filled rectangle of its full size with its text placed according to
    ''' TextAlign.
    ''' </summary>
    Public Sub Imprimer_Controle_Label(ByVal p_Label As Label, ByVal p_Origine As Point)

        Dim RectLabel As New Rectangle

        Dim TextAlign As ContentAlignment

        Dim strFormat As StringFormat

        Dim PosDepart_X As Integer
        Dim PosDepart_Y As Integer

        With (p_Label)

            PosDepart_X = p_Origine.X + p_Label.Left
            PosDepart_Y = p_Origine.Y + p_Label.Top

            RectLabel.X = PosDepart_X
            RectLabel.Y = PosDepart_Y
            RectLabel.Width = p_Label.Width
            RectLabel.Height = p_Label.Height

            TextAlign = p_Label.TextAlign

            strFormat = New StringFormat

            ' These three tests map the column of TextAlign to a horizontal StringAlignment. A new
            ' StringFormat already starts at Near, so any value not listed keeps left alignment.
            If TextAlign = ContentAlignment.BottomCenter _
                Or TextAlign = ContentAlignment.MiddleCenter _
                    Or TextAlign = ContentAlignment.TopCenter Then

                strFormat.Alignment = StringAlignment.Center
            End If

            If TextAlign = ContentAlignment.BottomLeft _
                Or TextAlign = ContentAlignment.MiddleLeft _
                    Or TextAlign = ContentAlignment.TopLeft Then

                strFormat.Alignment = StringAlignment.Near
            End If

            If TextAlign = ContentAlignment.BottomRight _
                Or TextAlign = ContentAlignment.MiddleRight _
                    Or TextAlign = ContentAlignment.TopRight Then

                strFormat.Alignment = StringAlignment.Far

            End If

            ' The row of TextAlign gives the vertical alignment. The Middle values fall to Case
            ' Else and are centred.
            Select Case TextAlign

                Case ContentAlignment.BottomCenter, ContentAlignment.BottomLeft, ContentAlignment.BottomRight
                    strFormat.LineAlignment = StringAlignment.Far

                Case ContentAlignment.TopCenter, ContentAlignment.TopLeft, ContentAlignment.TopRight
                    strFormat.LineAlignment = StringAlignment.Near

                Case Else
                    strFormat.LineAlignment = StringAlignment.Center

            End Select

            ' dessin du fond du label
            Using brsFond As New SolidBrush(p_Label.BackColor)
                ' The background is filled before the text so the text lands on top, and the fill
                ' covers the whole control rectangle.
                evtArgs.Graphics.FillRectangle(brsFond, RectLabel)
            End Using

            ' dessin texte du label
            Using brsTexte As New SolidBrush(p_Label.ForeColor)
                evtArgs.Graphics.DrawString(p_Label.Text, p_Label.Font, brsTexte, RectLabel, strFormat)
            End Using

        End With
    End Sub

    ''' <summary>
    ''' Draws a VSTextBox as its caption zone, an optional underline, a "(" separator and the value,
    ''' all with one StringFormat that is changed step by step between the DrawString calls.
    ''' </summary>
    Public Sub Imprimer_Controle_VSTextBox(ByVal p_TextBox As VSTextBox, ByVal p_Origine As Point)

        Dim RectZoneSaisie As New Rectangle


        With (p_TextBox)

            Using brshText As New SolidBrush(p_TextBox.ForeColor)

                Dim strFormat = New StringFormat
                ' BoxLeft is both the width of the caption zone and the offset at which the value
                ' starts. A zero value suppresses the caption, the underline and the separator.
                Dim iDistance = p_TextBox.BoxLeft

                Dim XBoxPoint As Point
                Dim XBoxPoint2 As Point
                Dim XBoxPen As Pen

                RectZoneSaisie.X = p_Origine.X + p_TextBox.Left
                RectZoneSaisie.Width = iDistance
                RectZoneSaisie.Height = p_TextBox.Height
                RectZoneSaisie.Y = p_Origine.Y + p_TextBox.Top

                strFormat.Trimming = StringTrimming.EllipsisCharacter
                ' The caption stays on one line, is trimmed with an ellipsis, and is not clipped
                ' to the rectangle.
                strFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                strFormat.Alignment = p_TextBox.LabelAlignment
                If p_TextBox.Multiline Then
                    strFormat.LineAlignment = StringAlignment.Near
                Else
                    strFormat.LineAlignment = StringAlignment.Center
                End If

                If iDistance > 0 And p_TextBox.LabelText.Length > 0 Then
                    evtArgs.Graphics.DrawString(p_TextBox.LabelText, p_TextBox.Font, brshText, RectZoneSaisie, strFormat)
                End If

                ' The underline sits 2 pixels above the control's bottom edge and spans exactly
                ' the caption zone. The pen is created even when nothing is drawn and is disposed
                ' in both cases.
                If p_TextBox.LabelUnderLine = True Then
                    XBoxPoint = New Point(RectZoneSaisie.X, RectZoneSaisie.Y + p_TextBox.Height - 2)
                    XBoxPoint2 = New Point(XBoxPoint.X + iDistance, XBoxPoint.Y)
                    XBoxPen = New Pen(brshText)

                    If iDistance > 0 Then
                        evtArgs.Graphics.DrawLine(XBoxPen, XBoxPoint, XBoxPoint2)
                    End If
                    XBoxPen.Dispose()

                End If

                If p_TextBox.LabelText.Length > 0 Then

                    ' The separator box starts 6 pixels before the value zone and is 4 pixels
                    ' wide. With origin X 0, Left 10 and BoxLeft 80, it spans 84 to 88. NoClip
                    ' lets the glyph overflow that narrow box.
                    RectZoneSaisie.X = p_Origine.X + p_TextBox.Left + iDistance - 6

                    If iDistance > 0 And p_TextBox.LabelText.Length > 0 Then

                        RectZoneSaisie.Width = 4
                        strFormat.Alignment = StringAlignment.Near
                        Dim strSequence = "("

                        evtArgs.Graphics.DrawString(strSequence, p_TextBox.Font, brshText, RectZoneSaisie, strFormat)
                    End If
                End If

                ' The value zone starts right after the caption and is BoxWidth plus 20 pixels
                ' wide. Its height is still the control's full height.
                RectZoneSaisie.X = p_Origine.X + p_TextBox.Left + iDistance
                RectZoneSaisie.Width = p_TextBox.BoxWidth + 20
                strFormat.Alignment = p_TextBox.TextAlign

                ' Multiline text drops the ellipsis and NoWrap so it wraps. LineLimit shows only
                ' lines that fit completely within the control's height.
                If p_TextBox.Multiline Then
                    strFormat.Trimming = StringTrimming.None
                    strFormat.FormatFlags = StringFormatFlags.NoClip Or StringFormatFlags.LineLimit
                End If

                ' A single-line value inherits the ellipsis, NoWrap and centred LineAlignment set
                ' above for the caption.
                evtArgs.Graphics.DrawString((p_TextBox.Text), p_TextBox.Font, brshText, RectZoneSaisie, strFormat)

            End Using

        End With
    End Sub

    ''' <summary>
    ''' Draws a VSNotePad's BoxText as wrapped text anchored at the control's top-left corner, with
    ''' no caption.
    ''' </summary>
    Public Sub Imprimer_Controle_VSNotePad(ByVal p_NotePad As VSNotePad, ByVal p_Origine As Point)

        Dim RectNotePad As New Rectangle

        With (p_NotePad)

            RectNotePad.X = p_Origine.X + p_NotePad.Left
            RectNotePad.Y = p_Origine.Y + p_NotePad.Top
            RectNotePad.Width = p_NotePad.Width
            RectNotePad.Height = p_NotePad.Height


            Using brshText As New SolidBrush(p_NotePad.ForeColor)

                Dim strFormat = New StringFormat

                RectNotePad.X = p_Origine.X + p_NotePad.Left
                ' The full control width set above is replaced by BoxWidth plus 20, the same
                ' widening used for the text box value.
                RectNotePad.Width = p_NotePad.BoxWidth + 20
                strFormat.Alignment = StringAlignment.Near
                strFormat.Trimming = StringTrimming.None
                strFormat.FormatFlags = StringFormatFlags.NoClip Or StringFormatFlags.LineLimit

                ' The height is still the control height, so with LineLimit any line that does not
                ' fit entirely is left off the page.
                evtArgs.Graphics.DrawString(p_NotePad.BoxText, p_NotePad.Font, brshText, RectNotePad, strFormat)

            End Using

        End With
    End Sub

    ''' <summary>
    ''' Draws a VSDateTimeBox with the same caption, underline and separator layout as the text box,
    ''' then the date formatted from BoxDate.
    ''' </summary>
    Public Sub Imprimer_Controle_VSDataDateTimeBox(ByVal p_DateTimeBox As VSDateTimeBox, ByVal p_Origine As Point)

        Dim RectZoneSaisie As New Rectangle

        With (p_DateTimeBox)
            Using brshText As New SolidBrush(p_DateTimeBox.ForeColor)

                Dim strFormat = New StringFormat
                Dim iDistance = p_DateTimeBox.BoxLeft

                Dim XBoxPoint As Point
                Dim XBoxPoint2 As Point
                Dim XBoxPen As Pen

                RectZoneSaisie.X = p_Origine.X + p_DateTimeBox.Left
                RectZoneSaisie.Width = iDistance
                RectZoneSaisie.Height = p_DateTimeBox.Height
                RectZoneSaisie.Y = p_Origine.Y + p_DateTimeBox.Top

                strFormat.Trimming = StringTrimming.EllipsisCharacter
                strFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                strFormat.Alignment = p_DateTimeBox.LabelAlignment

                ' Always centred vertically. There is no multiline case here.
                strFormat.LineAlignment = StringAlignment.Center

                If iDistance > 0 And p_DateTimeBox.LabelText.Length > 0 Then
                    evtArgs.Graphics.DrawString(p_DateTimeBox.LabelText, p_DateTimeBox.Font, brshText, RectZoneSaisie, strFormat)
                End If

                If p_DateTimeBox.LabelUnderLine Then
                    XBoxPoint = New Point(RectZoneSaisie.X, RectZoneSaisie.Y + p_DateTimeBox.Height - 2)
                    XBoxPoint2 = New Point(XBoxPoint.X + iDistance, XBoxPoint.Y)
                    XBoxPen = New Pen(brshText)

                    If iDistance > 0 Then

                        evtArgs.Graphics.DrawLine(XBoxPen, XBoxPoint, XBoxPoint2)

                    End If
                    XBoxPen.Dispose()

                End If

                If p_DateTimeBox.LabelText.Length > 0 Then

                    RectZoneSaisie.X = p_Origine.X + p_DateTimeBox.Left + iDistance - 6

                    If iDistance > 0 And p_DateTimeBox.LabelText.Length > 0 Then

                        RectZoneSaisie.Width = 4
                        strFormat.Alignment = StringAlignment.Near

                        Dim strSequence = "("

                        evtArgs.Graphics.DrawString(strSequence, p_DateTimeBox.Font, brshText, RectZoneSaisie, strFormat)
                    End If
                End If

                ' A null date prints only the caption parts and leaves the value zone blank.
                If p_DateTimeBox.IsNullDate Then
                Else

                    RectZoneSaisie.X = p_Origine.X + p_DateTimeBox.Left + iDistance
                    ' Unlike the text box, the value zone runs from the end of the caption to the
                    ' control's right edge, Width minus BoxLeft.
                    RectZoneSaisie.Width = p_DateTimeBox.Width - iDistance
                    strFormat.Alignment = p_DateTimeBox.TextAlign

                    Dim strTamponConcatene As String = ""

                    ' The string is built in pieces: an optional abbreviated day name and " - ",
                    ' then a part chosen by BoxDataType. Date gives the short date, Time gives the
                    ' short time, and any other type gives both joined by " - ". All of these use
                    ' the current culture's formats.
                    If p_DateTimeBox.DayNameVisible = True Then
                        strTamponConcatene = strTamponConcatene & p_DateTimeBox.BoxDate.ToString("ddd") & " - "
                    End If

                    Select Case p_DateTimeBox.BoxDataType

                        Case eDateTimeBoxDataType.Date
                            strTamponConcatene = strTamponConcatene & p_DateTimeBox.BoxDate.ToShortDateString()
                        Case eDateTimeBoxDataType.Time
                            strTamponConcatene = strTamponConcatene & p_DateTimeBox.BoxDate.ToShortTimeString()
                        Case Else
                            strTamponConcatene = strTamponConcatene & p_DateTimeBox.BoxDate.ToShortDateString() & " - " & p_DateTimeBox.BoxDate.ToShortTimeString()
                    End Select

                    evtArgs.Graphics.DrawString(strTamponConcatene, p_DateTimeBox.Font, brshText, RectZoneSaisie, strFormat)

                End If

            End Using

        End With
    End Sub

    ''' <summary>
    ''' Draws a VSComboBox with the shared caption layout and then the display text of the selected
    ''' item.
    ''' </summary>
    Public Sub Imprimer_Controle_VSDataComboBox(ByVal p_ComboBox As VSComboBox, ByVal p_Origine As Point)

        Dim RectZoneSaisie As New Rectangle

        With p_ComboBox

            Using brshText As New SolidBrush(.ForeColor)

                Dim strFormat = New StringFormat
                Dim iDistance = p_ComboBox.BoxLeft

                Dim XBoxPoint As Point
                Dim XBoxPoint2 As Point
                Dim XBoxPen As Pen

                RectZoneSaisie.X = p_Origine.X + p_ComboBox.Left
                RectZoneSaisie.Width = iDistance
                RectZoneSaisie.Height = p_ComboBox.Height
                RectZoneSaisie.Y = p_Origine.Y + p_ComboBox.Top

                strFormat.Trimming = StringTrimming.EllipsisCharacter
                strFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                strFormat.Alignment = p_ComboBox.LabelAlignment
                strFormat.LineAlignment = StringAlignment.Center

                If iDistance > 0 And p_ComboBox.LabelText.Length > 0 Then
                    evtArgs.Graphics.DrawString(p_ComboBox.LabelText, p_ComboBox.Font, brshText, RectZoneSaisie, strFormat)
                End If

                If p_ComboBox.LabelUnderLine = True Then
                    XBoxPoint = New Point(RectZoneSaisie.X, RectZoneSaisie.Y + p_ComboBox.Height - 2)
                    XBoxPoint2 = New Point(XBoxPoint.X + iDistance, XBoxPoint.Y)
                    XBoxPen = New Pen(brshText)

                    If iDistance > 0 Then
                        evtArgs.Graphics.DrawLine(XBoxPen, XBoxPoint, XBoxPoint2)
                    End If
                    XBoxPen.Dispose()
                End If


                If p_ComboBox.LabelText.Length > 0 Then

                    RectZoneSaisie.X = p_Origine.X + p_ComboBox.Left + iDistance - 6

                    If iDistance > 0 And p_ComboBox.LabelText.Length > 0 Then

                        RectZoneSaisie.Width = 4
                        strFormat.Alignment = StringAlignment.Near

                        Dim strSequence = "("

                        evtArgs.Graphics.DrawString(strSequence, p_ComboBox.Font, brshText, RectZoneSaisie, strFormat)
                    End If
                End If

                RectZoneSaisie.X = p_Origine.X + p_ComboBox.Left + iDistance
                ' The value zone is exactly BoxWidth wide, with no extra 20 pixels. Because the
                ' caption's ellipsis and NoWrap settings are still in force, a long item is
                ' trimmed to one line.
                RectZoneSaisie.Width = p_ComboBox.BoxWidth
                strFormat.Alignment = StringAlignment.Near

                evtArgs.Graphics.DrawString(p_ComboBox.SelectedDisplayMember, p_ComboBox.Font, brshText, RectZoneSaisie, strFormat)

            End Using

        End With

    End Sub

    ''' <summary>
    ''' Draws a VSCheckBox as a system-rendered box in a 20-pixel column, followed by its caption
    ''' text.
    ''' </summary>
    Public Sub Imprimer_Controle_VSDataCheckBox(ByVal p_CheckBox As VSCheckBox, ByVal p_Origine As Point)

        Dim RectLabel As New Rectangle
        Dim strFormat As New StringFormat
        Dim LabelTexte As Rectangle

        With p_CheckBox

            Using brshText As New SolidBrush(p_CheckBox.ForeColor)


                RectLabel.X = p_Origine.X + p_CheckBox.Left
                ' The box is shifted down 1 pixel while the text below is not.
                RectLabel.Y = p_Origine.Y + p_CheckBox.Top + 1
                RectLabel.Width = 20
                RectLabel.Height = p_CheckBox.Height

                ' The checked state is drawn normally, while an unchecked box uses
                ' ButtonState.Inactive and so appears greyed.
                If p_CheckBox.Checked Then
                    ControlPaint.DrawCheckBox(evtArgs.Graphics, RectLabel, ButtonState.Checked)
                Else
                    ControlPaint.DrawCheckBox(evtArgs.Graphics, RectLabel, ButtonState.Inactive)
                End If

                ' The text starts 22 pixels in, which is the 20-pixel box column plus a 2-pixel
                ' gap, and fills the rest of the control width.
                LabelTexte.X = p_Origine.X + p_CheckBox.Left + 22
                LabelTexte.Y = p_Origine.Y + p_CheckBox.Top
                LabelTexte.Width = p_CheckBox.Width - 22
                LabelTexte.Height = p_CheckBox.Height

                strFormat.Trimming = StringTrimming.EllipsisCharacter
                strFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                strFormat.Alignment = p_CheckBox.LabelAlignment
                strFormat.LineAlignment = StringAlignment.Center

                ' Unlike the other controls, the caption is drawn without testing for empty text,
                ' and its alignment comes from LabelAlignment.
                evtArgs.Graphics.DrawString(p_CheckBox.LabelText, p_CheckBox.Font, brshText, LabelTexte, strFormat)

                If p_CheckBox.LabelUnderLine Then

                    ' The underline here lies 1 pixel below the control's bottom edge and spans
                    ' the whole text zone, not 2 pixels above the bottom as in the other controls.
                    Dim XBoxPoint = New Point(LabelTexte.X, LabelTexte.Y + p_CheckBox.Height + 1)
                    Dim XBoxPen = New Pen(brshText)
                    Dim XBoxPoint2 = New Point(XBoxPoint.X + LabelTexte.Width, XBoxPoint.Y)

                    evtArgs.Graphics.DrawLine(XBoxPen, XBoxPoint, XBoxPoint2)
                    XBoxPen.Dispose()

                End If
            End Using

        End With
    End Sub


    ''' <summary>
    ''' Returns False at the first VSTextBox, in collection order and depth first, whose
    ''' DataEntryValidated is False; otherwise it returns True.
    ''' </summary>
    Public Function Valider_Saisie_VSTextBox(ByVal p_Controls As Forms.Control.ControlCollection) As Boolean

        Dim fvalidation As Boolean = True

        For Each ctlParcours As Forms.Control In p_Controls

            ' Visibility is not checked, so hidden text boxes also count. The children of a
            ' VSTextBox are not examined.
            If TypeOf ctlParcours Is VSTextBox Then
                If DirectCast(ctlParcours, VSTextBox).DataEntryValidated Then
                Else
                    fvalidation = False
                    Exit For
                End If
            Else
                ' Any other control with children is searched recursively. A failure anywhere
                ' below stops the whole walk at once.
                If ctlParcours.HasChildren Then
                    If Valider_Saisie_VSTextBox(ctlParcours.Controls) Then
                    Else

                        fvalidation = False
                        Exit For
                    End If
                End If
            End If

        Next

        ' An empty collection, or one without any VSTextBox, gives True.
        Valider_Saisie_VSTextBox = fvalidation

    End Function


    ''' <summary>
    ''' Entry point for printing a control tree onto a page, normally from a PrintPage handler.
    ''' Labels are left out unless p_Imprimer_Labels is True.
    ''' </summary>
    Public Sub Imprimer_Controles_DataBox(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal p_Controls As Forms.Control.ControlCollection, ByVal p_Origine As Point, Optional ByVal p_Imprimer_Labels As Boolean = False)
        ' Must be assigned before the walk, because every drawing method reads Graphics through
        ' this field.
        Me.evtArgs = e

        f_Imprimer_Collection_Controles_DataBox(p_Controls, p_Origine, p_Imprimer_Labels)
    End Sub

End Class
