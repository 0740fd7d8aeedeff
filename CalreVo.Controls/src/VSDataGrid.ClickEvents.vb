' Extends the Windows Forms DataGrid with click events for the background, cells and column
' headers, all typed by VSCellPositionEventHandler, plus a selection-change event.
Partial Public Class VSDataGrid
    Inherits System.Windows.Forms.DataGrid

#Region " Events "
    Public Event BackgroundRightClick As CalreVo.Controls.VSCellPositionEventHandler
    Public Event RightClick As CalreVo.Controls.VSCellPositionEventHandler
    Public Event LeftClick As CalreVo.Controls.VSCellPositionEventHandler
    Public Event ColumnHeaderLeftClick As CalreVo.Controls.VSCellPositionEventHandler
    Public Event ColumnHeaderRightClick As CalreVo.Controls.VSCellPositionEventHandler
    ''' <summary>
    ''' Unlike the click events, this uses a delegate type nested in VSDataGrid itself.
    ''' </summary>
    Public Event SelectionChanged As VSDataGrid.SelectionChangedEventHandler
#End Region

End Class
