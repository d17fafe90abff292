Partial Class FRM_Slabs
    Inherits System.Windows.Forms.Form

End Class
