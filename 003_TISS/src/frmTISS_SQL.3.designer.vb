Partial Class frmTISS_SQL
    Inherits System.Windows.Forms.Form

End Class
