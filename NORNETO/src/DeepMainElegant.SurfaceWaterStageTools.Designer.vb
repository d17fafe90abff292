Partial Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    Friend WithEvents CHK_Cost_Calc As Elegant.Ui.CheckBox

    Friend WithEvents CHK_Schedule_Use As Elegant.Ui.CheckBox

    Friend WithEvents RBTN_Crews As Elegant.Ui.Button
    Friend WithEvents RBTN_StageTimes As Elegant.Ui.Button
    Friend WithEvents RBTN_Expenses As Elegant.Ui.Button
    Friend WithEvents ListBoringDS As Elegant.Ui.ComboBox
    Friend WithEvents RBTN_EditBoring2 As Elegant.Ui.Button
    Friend WithEvents editEditWall1 As Elegant.Ui.Button
    Friend WithEvents MNU_UseRightWall As Elegant.Ui.ToggleButton
    Friend WithEvents btnEditWall2 As Elegant.Ui.Button
    Friend WithEvents RTXT_SurfaceEL_EL As Elegant.Ui.NumericUpDown
    Friend WithEvents RTXT_SurfaceEL_Center As Elegant.Ui.NumericUpDown
    Friend WithEvents RTXT_SurfaceEL_R As Elegant.Ui.NumericUpDown
    Friend WithEvents Separator6 As Elegant.Ui.Separator
    Friend WithEvents RibbonDrop_SurfaceOptions As Elegant.Ui.DropDown
    Friend WithEvents RTXT_Water_Left As Elegant.Ui.NumericUpDown
    Friend WithEvents RTXT_Water_Center As Elegant.Ui.NumericUpDown
    Friend WithEvents RTXT_Water_Right As Elegant.Ui.NumericUpDown
    Friend WithEvents BTN_Stage_Add As Elegant.Ui.Button
    Friend WithEvents BTN_Stage_Delete As Elegant.Ui.Button
    Friend WithEvents BTN_Stage_Insert As Elegant.Ui.Button
    Friend WithEvents BTN_Stage_Copy As Elegant.Ui.Button
    Friend WithEvents BTN_Stage_Paste As Elegant.Ui.Button
    Friend WithEvents Label1 As Elegant.Ui.Label
    Friend WithEvents Separator8 As Elegant.Ui.Separator
    Friend WithEvents RibbonDrop_DrainedMode As Elegant.Ui.DropDown
    Friend WithEvents RibbonDrop_WaterMode As Elegant.Ui.DropDown
    Friend WithEvents _PanelMain As System.Windows.Forms.Panel
    Friend WithEvents SplitContainerMain As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents Tool_select As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Erase As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Split As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Tieback As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Strut As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Raker As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Slab As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_FixedSupport As System.Windows.Forms.ToolStripButton
End Class
