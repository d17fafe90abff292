Partial Public Class FRM_BuildingWiz
    Inherits System.Windows.Forms.Form

End Class
