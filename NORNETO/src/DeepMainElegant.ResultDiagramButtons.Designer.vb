Partial Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    Friend WithEvents RibbonButtonCloughDxHexc As Elegant.Ui.Button
    Friend WithEvents RibbonButtonCloughDx As Elegant.Ui.Button
    Friend WithEvents RibbonGroup40 As Elegant.Ui.RibbonGroup

    Friend WithEvents RibbonButtonCostVsStage As Elegant.Ui.Button
	Friend WithEvents RibbonButtonExcavationCost As Elegant.Ui.Button
	Friend WithEvents RibbonButtonSupportCost As Elegant.Ui.Button
	Friend WithEvents RibbonButtonCostVsTime As Elegant.Ui.Button
    Friend WithEvents RibbonButtonWallCost As Elegant.Ui.Button
    Friend WithEvents RibbonButtonDewateringCost As Elegant.Ui.Button

    Friend WithEvents RibbonGroup41 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonButtonDisplHorizontal As Elegant.Ui.Button
    Friend WithEvents RibbonButtonDisplVertical As Elegant.Ui.Button
    Friend WithEvents RibbonGroup42 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonButtonForcesMoments As Elegant.Ui.Button
    Friend WithEvents RibbonButtonForcesShear As Elegant.Ui.Button
    Friend WithEvents RibbonButtonForcesAll As Elegant.Ui.Button
    Friend WithEvents RibbonGroup43 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonButtonPressureSoil As Elegant.Ui.Button
    Friend WithEvents RibbonButtonPressureSurcharge As Elegant.Ui.Button
    Friend WithEvents RibbonButtonPressureTotal As Elegant.Ui.Button
    Friend WithEvents RibbonButtonPressureWater As Elegant.Ui.Button
    Friend WithEvents RibbonButtonPressureSeismic As Elegant.Ui.Button
    Friend WithEvents RibbonButtonPressureAll As Elegant.Ui.Button

    Friend WithEvents RibbonGroup44 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup45 As Elegant.Ui.RibbonGroup
    Friend WithEvents RBTN_ShowWarnings As Elegant.Ui.Button
    Friend WithEvents RBTN_ShowSummaryALL As Elegant.Ui.Button
    Friend WithEvents RBTN_ShowSummary As Elegant.Ui.Button
    Friend WithEvents RibbonGroup46 As Elegant.Ui.RibbonGroup
    Friend WithEvents RBTN_Print_Screen As Elegant.Ui.Button

    Friend WithEvents RibbonGroupBefRawData As Elegant.Ui.RibbonGroup
    Friend WithEvents RBTN_PAR_ShowInput As Elegant.Ui.Button
    Friend WithEvents RBTN_PAR_ShowOutput As Elegant.Ui.Button
    Friend WithEvents RBTN_PAR_ShowXYE As Elegant.Ui.Button
    Friend WithEvents CHK_Paratie_CopyToDirectory As Elegant.Ui.CheckBox
	Friend WithEvents RibbonGroup_Conventional_WallEmbed As Elegant.Ui.RibbonGroup
	Friend WithEvents RibbonGroup_Paratie_Zcut As Elegant.Ui.RibbonGroup
	Friend WithEvents RibbonGroup_Conventional_Basal As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup53 As Elegant.Ui.RibbonGroup
    Friend WithEvents CHK_UseZcut As Elegant.Ui.CheckBox
    Friend WithEvents TXT_Zcut As Elegant.Ui.TextBox
    Friend WithEvents RibbonGroup54 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup55 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup56 As Elegant.Ui.RibbonGroup
    Friend WithEvents RibbonGroup_Conventional_OptimizeToe As Elegant.Ui.RibbonGroup
End Class
