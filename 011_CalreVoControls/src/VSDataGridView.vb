Public Class VSDataGridView
    Inherits DataGridView

End Class
