Partial Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnSteel As Elegant.Ui.Button

    Friend WithEvents Separator65 As Elegant.Ui.Separator
    Friend WithEvents btnMaterialUser As Elegant.Ui.Button
    Friend WithEvents btnMaterialTimber As Elegant.Ui.Button
    Friend WithEvents DRP_ProblemType As Elegant.Ui.DropDown
    Friend WithEvents PopupMenu51 As Elegant.Ui.PopupMenu
    Friend WithEvents TOG_ProblemType_Auto As Elegant.Ui.ToggleButton
    Friend WithEvents TOG_ProblemType_0 As Elegant.Ui.ToggleButton
    Friend WithEvents TOG_ProblemType_1 As Elegant.Ui.ToggleButton
    Friend WithEvents TOG_ProblemType_3 As Elegant.Ui.ToggleButton
    Friend WithEvents Separator66 As Elegant.Ui.Separator
    Friend WithEvents BTN_LinkDS As Elegant.Ui.Button
    Friend WithEvents TOG_ProblemType_2 As Elegant.Ui.ToggleButton
    Friend WithEvents BTN_STR_MatChange2 As Elegant.Ui.SplitButton
    Friend WithEvents PopupMenu52 As Elegant.Ui.PopupMenu
    Friend WithEvents BTN_Edit_STRmatChanges As Elegant.Ui.Button
    Friend WithEvents BTN_STRmatChange_Erase As Elegant.Ui.Button
    Friend WithEvents BTN_STRmatChange_EraseAll As Elegant.Ui.Button
    Friend WithEvents SPLT_ToeFS As Elegant.Ui.SplitButton
    Friend WithEvents PopupMenu53 As Elegant.Ui.PopupMenu
    Friend WithEvents TOG_ToeFS_passive As Elegant.Ui.ToggleButton
    Friend WithEvents TOG_ToeFS_Rotation As Elegant.Ui.ToggleButton
    Friend WithEvents TOG_ToeFS_Length As Elegant.Ui.ToggleButton
    Friend WithEvents SPLT_Basal As Elegant.Ui.SplitButton
    Friend WithEvents PopupMenu54 As Elegant.Ui.PopupMenu
    Friend WithEvents TOG_BasalFS As Elegant.Ui.ToggleButton
    Friend WithEvents TOG_Clough As Elegant.Ui.ToggleButton
    Friend WithEvents SPLT_Settlements As Elegant.Ui.SplitButton
    Friend WithEvents PopupMenu55 As Elegant.Ui.PopupMenu
    Friend WithEvents TOG_Settle_Calc As Elegant.Ui.ToggleButton
    Friend WithEvents TOG_CloughUseMod As Elegant.Ui.ToggleButton
    Friend WithEvents BTN_PerformBatchTestingWithSave As Elegant.Ui.Button
    Friend WithEvents BTN_BatchForm As Elegant.Ui.Button
    Friend WithEvents TOG_Zoom1to1 As Elegant.Ui.ToggleButton
    Friend WithEvents TOG_SLP_ANAL_BISHOP As Elegant.Ui.ToggleButton
    Friend WithEvents Separator67 As Elegant.Ui.Separator
    Friend WithEvents Separator68 As Elegant.Ui.Separator
    Friend WithEvents BTN_STRC_EUR_ALLOW As Elegant.Ui.Button
    Friend WithEvents BTN_SCODES_GEN_EUR_DA1 As Elegant.Ui.Button
    Friend WithEvents Separator69 As Elegant.Ui.Separator
    Friend WithEvents Separator70 As Elegant.Ui.Separator
    Friend WithEvents CHK_Use_Custom_FS_TBSTR As Elegant.Ui.CheckBox
    Friend WithEvents TXT_Tieback_FS_STR As Elegant.Ui.TextBox
    Friend WithEvents RibbonGroup_PileSettings As Elegant.Ui.RibbonGroup
    Friend WithEvents BTN_PileSettings As Elegant.Ui.Button
End Class
