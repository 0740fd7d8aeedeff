' Paints a grid text column so that each cell's text is compared with the same column's values in
' the rows directly above and below. Paint stores those two neighbouring values in lowercase and
' keeps a clone of the foreground brush. DrawCellContent reads those fields, so it relies on Paint
' having run for the same row first. A cell that equals a neighbour, ignoring case, is drawn
' wholly in red. Otherwise, if any of its words also occurs in a neighbour, the cell is drawn
' piece by piece with the shared words in green.
Option Explicit On
Option Strict On


Imports System.Windows.Forms


Public Class VSDataGridColorTextBoxColumn
    Inherits VSDataGridTextBoxColumn
    ' =====================================================================================
    '   Class :  VSDataGridColorTextBoxColumn
    ' ------------------------------------------------------------------------------------
    '   Dependent on:  VSDataGridTextBoxColumn   (inherits)
    ' ------------------------------------------------------------------------------------
    '   Platform:   VS.NET 2005; VB 8
    ' =====================================================================================
    ' History:
    '   2016-03-29   1.0.1    Removed extraneous call to Dispose()
    '   2014-06-13   1.0.0    Coded for sort status images on header
    ' =====================================================================================
    '
    Private mp_Private_PrevRowFieldVal As String        ' ### Created: 10/19/2011 7:06:23 PM
    ''' <summary>
    ''' Holds the lowercased text of the next row's cell, or empty on the last row; this field and
    ''' the previous-row value are overwritten on every Paint call.
    ''' </summary>
    Private mp_Private_NextRowFieldVal As String        ' ### Created: 10/19/2011 7:08:17 PM
    '
    Private mp_Private_BackBrush As Brush
    ''' <summary>
    ''' Brush for text that matches a whole neighbouring value.
    ''' </summary>
    Private mp_Private_HighlightSameBrush As Brush = New SolidBrush(Color.Red)
    ''' <summary>
    ''' Brush for single words that also occur in a neighbouring row.
    ''' </summary>
    Private mp_Private_HighlightBackBrush As Brush = New SolidBrush(Color.Green)


    Public Sub New(ByVal Table As Integer, ByVal Column As Integer)
        MyBase.New(Table, Column)
    End Sub

    Public Sub New(ByVal p_ColumnIndex As Integer)
        MyBase.New(p_ColumnIndex)
    End Sub

    ''' <summary>
    ''' Base resources are released first, then the owned brushes; any exception while disposing the
    ''' brushes is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        ' ### Last Edit:  2014-06-03
        MyBase.Dispose()

        Try
            If mp_Private_BackBrush Is Nothing Then

            Else
                mp_Private_BackBrush.Dispose()
            End If

            mp_Private_HighlightSameBrush.Dispose()
            mp_Private_HighlightBackBrush.Dispose()

        Catch

        End Try
    End Sub

    Protected Overloads Overrides Sub Paint(ByVal g As System.Drawing.Graphics, _
                                ByVal bounds As System.Drawing.Rectangle, _
                                ByVal source As System.Windows.Forms.CurrencyManager, _
                                ByVal rowNum As Integer, _
                                ByVal backbrush As System.Drawing.Brush, _
                                ByVal forebrush As System.Drawing.Brush, _
                                ByVal alignToRight As Boolean)
        '
        If mp_Private_BackBrush IsNot Nothing Then mp_Private_BackBrush.Dispose()
        ' Cloned so the column keeps its own copy; DrawCellContent compares this colour with the
        ' brush it is handed for the cell.
        mp_Private_BackBrush = CType(forebrush.Clone, Drawing.Brush)
        '
        ' ### Last Edit:  2011-10-19
        ' ### http://support.microsoft.com/kb/308677  : "If you change the text 
        '   of a particular cell in a DataGridView control and then scroll, 
        '   focus back to the first cell, or click a different cell, the 
        '   formatting for the datagridview displays incorrectly"
        '   and a solution involving CellValueChanged() event where
        '   value DBNull is converted to Empty string, but does not seem to help 
        '   in referenced situation;  However... don't want to squash situations 
        '   where DBNull values do get special treatment.
        '
        ' ### Last Edit:  2011-10-19
        If rowNum = 0 Then
            mp_Private_PrevRowFieldVal = ""
        Else
            ' A DBNull neighbour yields an empty string here.
            mp_Private_PrevRowFieldVal = Me.GetColumnValueAtRow(source, rowNum - 1).ToString.ToLower()
        End If
        '
        ' ### Last Edit:  2011-10-19
        If rowNum = CType(Me.DataGridTableStyle.DataGrid, VSDataGrid).GetRowCount() - 1 Then
            ' The last row has no next row, so an empty value is used; it adds no words later
            ' because empty words are skipped.
            mp_Private_NextRowFieldVal = ""
        Else
            ' ### Last Edit:  2011-10-19
            mp_Private_NextRowFieldVal = Me.GetColumnValueAtRow(source, rowNum + 1).ToString.ToLower()
        End If

        MyBase.Paint(g, bounds, source, rowNum, backbrush, forebrush, alignToRight)
    End Sub


    Friend Overrides Sub DrawCellContent(ByVal g As Graphics, ByVal e As VSFormatCellEventArgs, ByVal bounds As Rectangle, ByVal val As Object)
        Dim objForeBrush As Pen
        Dim objBackBrush As Pen
        Dim arrWords() As String
        Dim strWord As String
        Dim boolContainsDiff As Boolean
        Dim sngWidth As Single
        '
        g.FillRectangle(e.BackBrush, bounds)

        If _ValueVisible AndAlso e.ValueVisible Then

            If _DBNullVisible Then
                If IsDBNull(val) Then
                    ' DBNull cells show a fixed table string in the normal colour and skip all
                    ' comparison.
                    g.DrawString(StringTable.cmj(33766), e.TextFont, e.ForeBrush, bounds, _StringFormat)
                    Exit Sub
                End If
            End If

            ' ### Last Edit:  2011-10-19
            Dim varNewText As String = val.ToString()

            objForeBrush = New Pen(e.ForeBrush)
            objBackBrush = New Pen(mp_Private_BackBrush)

            ' When the cell's brush differs in colour from the one cloned in Paint, the text is
            ' drawn plainly with no neighbour highlighting.
            If objForeBrush.Color <> objBackBrush.Color Then
                g.DrawString(varNewText, e.TextFont, e.ForeBrush, bounds, _StringFormat)
                objForeBrush.Dispose()
                objBackBrush.Dispose()
                Exit Sub
            End If

            objForeBrush.Dispose()
            objBackBrush.Dispose()

            ' This is a whole-value match against either neighbour, ignoring case; for example,
            ' "Pear" next to "pear" is drawn entirely in red.
            If String.Compare(varNewText, mp_Private_NextRowFieldVal, True) = 0 OrElse String.Compare(varNewText, mp_Private_PrevRowFieldVal, True) = 0 Then
                g.DrawString(varNewText, e.TextFont, mp_Private_HighlightSameBrush, bounds, _StringFormat)
                Exit Sub
            End If

            Dim lstRowWords As List(Of String) = New List(Of String)

            boolContainsDiff = False

            ' The current text is split on single spaces after the same table-string replacement
            ' used for the neighbours, so both sides split alike.
            arrWords = varNewText.Replace(StringTable.cmj(33789), StringTable.cmj(33787)).Split(" "c)

            For Each strWord In mp_Private_NextRowFieldVal.Replace(StringTable.cmj(33789), StringTable.cmj(33787)).Split(" "c)
                ' Words of one character or less after trimming are left out, so single letters
                ' and the empty entries from doubled spaces never count as shared.
                If strWord.Trim().Length > 1 Then
                    lstRowWords.Add(strWord.Trim().ToLower())
                End If
            Next

            For Each strWord In mp_Private_PrevRowFieldVal.Replace(StringTable.cmj(33789), StringTable.cmj(33787)).Split(" "c)
                If strWord.Trim().Length > 1 Then
                    lstRowWords.Add(strWord.Trim().ToLower())
                End If
            Next

            For Each strWord In arrWords
                ' Any one shared word is enough to switch to piece-by-piece drawing.
                If lstRowWords.Contains(strWord.Trim().ToLower()) Then
                    boolContainsDiff = True
                    If boolContainsDiff Then Exit For
                End If
            Next

            ' With no shared word, the text is drawn once in the normal colour.
            If Not boolContainsDiff Then
                g.DrawString(varNewText, e.TextFont, e.ForeBrush, bounds, _StringFormat)
                Exit Sub
            End If

            strWord = ""

            For intIndex As Integer = 0 To arrWords.GetUpperBound(0)
                If intIndex = 0 Then
                    strWord = arrWords(intIndex)
                Else
                    Dim szWord As SizeF = g.MeasureString(strWord, e.TextFont)
                    sngWidth = szWord.Width
                    ' Each piece after the first moves the draw position right by the floored
                    ' width of the previous piece, measured with its prefix; bounds is a local
                    ' copy of the structure, so the caller's rectangle is unchanged.
                    bounds.X += Convert.ToInt32(Math.Floor(sngWidth))

                    If arrWords(intIndex).StartsWith(StringTable.cmj(33789)) Then
                        strWord = arrWords(intIndex)
                    Else
                        ' Pieces after the first get a table-string prefix unless they already
                        ' start with the replaced marker.
                        strWord = StringTable.cmj(33784) & arrWords(intIndex)
                    End If
                End If

                ' For example, text "Red Apple" with neighbours "green apple" and "pear" collects
                ' pear, green and apple; "Red" is drawn in the normal colour and the piece holding
                ' "Apple" in green.
                If lstRowWords.Contains(arrWords(intIndex).Trim().ToLower()) Then
                    g.DrawString(strWord, e.TextFont, mp_Private_HighlightBackBrush, bounds, _StringFormat)
                Else
                    g.DrawString(strWord, e.TextFont, e.ForeBrush, bounds, _StringFormat)
                End If
            Next

        End If

    End Sub


End Class
