Imports CBIOS4NET.Database.CBIOS_DB_AC
Imports CBIOS4NET.Database
Imports CBIOS4NET
Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form


End Class
