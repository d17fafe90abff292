Partial Class FRM_COST
    Inherits System.Windows.Forms.Form

End Class
