Partial Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnAddWallSurcharge As Elegant.Ui.ToggleButton
    Friend WithEvents BTN_PrescribedConditions As Elegant.Ui.ToggleButton
    Friend WithEvents btnToolPointLoad As Elegant.Ui.ToggleButton
    Friend WithEvents btnAddWallLineLoad As Elegant.Ui.ToggleButton
    Friend WithEvents RibbonGroupPanel20 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup_SupportsTable As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroupPanel21 As Elegant.Ui.RibbonGroup
    Friend WithEvents Separator2 As Elegant.Ui.Separator
    Friend WithEvents RBTM_LineLoads_Table As Elegant.Ui.Button
    Friend WithEvents RBTN_StripLoads_Table As Elegant.Ui.Button
    Friend WithEvents btnToolAddBldg As Elegant.Ui.ToggleButton
    Friend WithEvents btnToolAddFooting As Elegant.Ui.ToggleButton
    Friend WithEvents RBTN_FootingTable As Elegant.Ui.Button
    Friend WithEvents btnAddTieback As Elegant.Ui.ToggleButton
    Friend WithEvents btnAddRaker As Elegant.Ui.ToggleButton
    Friend WithEvents btnAddFixity As Elegant.Ui.ToggleButton
    Friend WithEvents btnAddStrut As Elegant.Ui.ToggleButton
    Friend WithEvents btnAddSlab As Elegant.Ui.ToggleButton
    Friend WithEvents btnAddSpring As Elegant.Ui.ToggleButton
    Friend WithEvents RBTN_SupportsTable As Elegant.Ui.Button
    Friend WithEvents Separator3 As Elegant.Ui.Separator
    Friend WithEvents CHK_UseSoilBond As Elegant.Ui.CheckBox
    Friend WithEvents RDROP_AutoTB As Elegant.Ui.DropDown
    Friend WithEvents RibbonGroupPanel_EQ1 As Elegant.Ui.RibbonGroup
    Friend WithEvents CHK_UseSeismic As Elegant.Ui.CheckBox
    Friend WithEvents RibbonGroupPanel_EQ2 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroupPanel_EQ3 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroupPanel_EQ4 As Elegant.Ui.RibbonGroup
    Friend WithEvents RBTN_ElasticLoadOoptions As Elegant.Ui.Button
    Friend WithEvents Label4 As Elegant.Ui.Label
    Friend WithEvents Label7 As Elegant.Ui.Label
    Friend WithEvents Label5 As Elegant.Ui.Label
    Friend WithEvents Label6 As Elegant.Ui.Label
    Friend WithEvents RibbonDrop_EQ_Method As Elegant.Ui.DropDown
    Friend WithEvents RibbonButton6 As Elegant.Ui.ToggleButton
    Friend WithEvents CHK_EQ_FromHexc As Elegant.Ui.CheckBox
    Friend WithEvents RTXT_EQ_B As Elegant.Ui.TextBox
    Friend WithEvents RBTN_EQ_PAR_Water As Elegant.Ui.DropDown
    Friend WithEvents RBTN_EQ_EditParatie As Elegant.Ui.Button
    Friend WithEvents RibbonGroup28 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup29 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup30 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroupPanel_WallFriction As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup_Conventional_Methods As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroupPanel24 As Elegant.Ui.RibbonGroup
    Friend WithEvents TXT_DeltaZ As Elegant.Ui.TextBox
    Friend WithEvents RibbonDrop_SCODE As Elegant.Ui.DropDown

End Class
