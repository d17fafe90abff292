Partial Class FRM_Wall
    Inherits System.Windows.Forms.Form

End Class
