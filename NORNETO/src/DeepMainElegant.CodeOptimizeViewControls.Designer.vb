Partial Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    Friend WithEvents RibbonGroup58 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup59 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup60 As Elegant.Ui.RibbonGroup

    Friend WithEvents RibbonDrop_SteelCode_Allow As Elegant.Ui.DropDown
    Friend WithEvents RDROP_STR_Standard As Elegant.Ui.DropDown
    Friend WithEvents RBTN_CONC_Code As Elegant.Ui.DropDown

    Friend WithEvents CHK_Use_WallFS As Elegant.Ui.CheckBox
    Friend WithEvents CHK_IncludeAxial As Elegant.Ui.CheckBox
    Friend WithEvents RTXT_Wall_STR_FS As Elegant.Ui.TextBox
    Friend WithEvents RBTN_OptimizeOptions As Elegant.Ui.Button
    Friend WithEvents CHK_Optimize_Supports As Elegant.Ui.CheckBox
    Friend WithEvents CHK_Optimize_Wall As Elegant.Ui.CheckBox

    Friend WithEvents CHK_Toe_AutoDesign As Elegant.Ui.CheckBox
    Friend WithEvents TXT_ToeMinFS As Elegant.Ui.TextBox
    Friend WithEvents RTXT_TOE_DL As Elegant.Ui.TextBox
    Friend WithEvents RibbonGroup61 As Elegant.Ui.RibbonGroup

    Friend WithEvents btnGRID As Elegant.Ui.ToggleButton
    Friend WithEvents btnAxesOnOff As Elegant.Ui.ToggleButton
    Friend WithEvents btnSNAP As Elegant.Ui.ToggleButton
    Friend WithEvents btnSnapOption As Elegant.Ui.Button
    Friend WithEvents RibbonGroup62 As Elegant.Ui.RibbonGroup

    Friend WithEvents ToolBarButton45N As Elegant.Ui.Button
    Friend WithEvents ToolBarButton46N As Elegant.Ui.Button
    Friend WithEvents ToolBarButton47N As Elegant.Ui.ToggleButton
    Friend WithEvents ToolBarButton48N As Elegant.Ui.Button
    Friend WithEvents RibbonGroup63 As Elegant.Ui.RibbonGroup

    Friend WithEvents ToolBarButton45NN As Elegant.Ui.ToggleButton
    Friend WithEvents ToolBarButton46NN As Elegant.Ui.ToggleButton
    Friend WithEvents ToolBarButton47NN As Elegant.Ui.ToggleButton
    Friend WithEvents TLB_ShowAssumptions As Elegant.Ui.ToggleButton
    Friend WithEvents TLB_ShowKaKp As Elegant.Ui.ToggleButton
    Friend WithEvents RibbonGroup64 As Elegant.Ui.RibbonGroup

    Friend WithEvents TLSTR_TopView As Elegant.Ui.Button
    Friend WithEvents TLSTR_2Dplan As Elegant.Ui.Button
    Friend WithEvents TLSTR_3D As Elegant.Ui.Button
    Friend WithEvents RibbonGroup65 As Elegant.Ui.RibbonGroup
    Friend WithEvents Label19 As Elegant.Ui.Label
    Friend WithEvents CBX_DrawItemToGraphics As Elegant.Ui.ComboBox
    Friend WithEvents RibbonGroup66 As Elegant.Ui.RibbonGroup

    Friend WithEvents MNU_Gen3D As Elegant.Ui.Button
    Friend WithEvents RBTN_CostOptions As Elegant.Ui.Button

End Class
