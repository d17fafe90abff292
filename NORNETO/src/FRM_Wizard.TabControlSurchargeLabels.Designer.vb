Partial Class FRM_Wizard
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents LAB_Q1 As Label
    Friend WithEvents LAB_L11 As Label
    Friend WithEvents LAB_L12 As Label
    Friend WithEvents LAB_Q2 As Label
    Friend WithEvents LAB_L13 As Label
    Friend WithEvents LAB_Q3 As Label
    Friend WithEvents TBC_Wizard As Windows.Forms.TabControl
    Friend WithEvents IMGL_TB_Bench As System.Windows.Forms.ImageList
    Friend WithEvents DATE_1 As DateTimePicker
End Class
