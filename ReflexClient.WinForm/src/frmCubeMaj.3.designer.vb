Partial Class frmCubeMaj
    Inherits System.Windows.Forms.Form

End Class
