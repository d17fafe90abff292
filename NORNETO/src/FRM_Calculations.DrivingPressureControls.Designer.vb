Partial Class FRM_Calculations
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents CHK_DR_ZeroBelowSub As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_DR_KaBelowSub As System.Windows.Forms.CheckBox
    Friend WithEvents BTN_DR_UserDefine As System.Windows.Forms.Button
    Friend WithEvents RB_DR_User As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_Drive_TwoStep_RM2 As System.Windows.Forms.TextBox
    Friend WithEvents LAB_P1 As System.Windows.Forms.Label
End Class
