Partial Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    Friend WithEvents CHK_CalculateGEOaxial As Elegant.Ui.CheckBox
    Friend WithEvents Separator71 As Elegant.Ui.Separator
    Friend WithEvents TOG_UseSimpleSpan As Elegant.Ui.ToggleButton
    Friend WithEvents Separator72 As Elegant.Ui.Separator
    Friend WithEvents CHK_SoilNailTestQskin As Elegant.Ui.CheckBox
    Friend WithEvents LAB_SoilNailTestQskin As Elegant.Ui.Label
    Friend WithEvents ButtonGroupSlopeNailsQ As Elegant.Ui.ButtonGroup
    Friend WithEvents Panel10 As Elegant.Ui.Panel
    Friend WithEvents RibbonDrop_ChangeCommands As Elegant.Ui.SplitButton
    Friend WithEvents Group_UserGraphs As Elegant.Ui.RibbonGroup
    Friend WithEvents BTN_UserGraphs As Elegant.Ui.Button
    Friend WithEvents RBTM_STR_Standard_3 As Elegant.Ui.Button
    Friend WithEvents RibbonGroup_resultsTrench As Elegant.Ui.RibbonGroup
    Friend WithEvents TOG_FS3D As Elegant.Ui.ToggleButton
    Friend WithEvents TOG_FS2D As Elegant.Ui.ToggleButton
    Friend WithEvents TOG_SLURRY_FS_TABLES As Elegant.Ui.ToggleButton
End Class
