Partial Class FRM_Struts
    Inherits System.Windows.Forms.Form

    Friend WithEvents LAB_Cw As Label
    Friend WithEvents LAB_I3 As Label
    Friend WithEvents LAB_W As Label
    Friend WithEvents LAB_Sx2 As Label
    Friend WithEvents LAB_Sx1 As Label
    Friend WithEvents LAB_I2 As Label
    Friend WithEvents LAB_I1 As Label
    Friend WithEvents LAB_E As Label
    Friend WithEvents LAB_F2 As Label
    Friend WithEvents LAB_F1 As Label
    Friend WithEvents LAB_A1 As Label
    Friend WithEvents LAB_Fy As Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TXT_RED_Dtp As System.Windows.Forms.TextBox
    Friend WithEvents TXT_RED_TpMin As System.Windows.Forms.TextBox
    Friend WithEvents TXT_RED_TpMax As System.Windows.Forms.TextBox
    Friend WithEvents TXT_RED_DR As System.Windows.Forms.TextBox
    Friend WithEvents TXT_RED_DPmin As System.Windows.Forms.TextBox
    Friend WithEvents TXT_RED_DpMax As System.Windows.Forms.TextBox
    Friend WithEvents CHK_RED_KeepSame As System.Windows.Forms.CheckBox
    Friend WithEvents TXT_RED_Dminus As System.Windows.Forms.TextBox
    Friend WithEvents TXT_RED_Dplus As System.Windows.Forms.TextBox
    Friend WithEvents GRB_KeepSame As System.Windows.Forms.GroupBox
End Class
