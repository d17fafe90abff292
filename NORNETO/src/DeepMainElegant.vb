' Declares, as part of a partial Windows Forms form, Elegant.Ui ribbon controls: toggle buttons,
' plain buttons, popup menus, ribbon groups, a panel, labels, a check box and separators. Each
' field is Friend WithEvents, so members of this class can bind its events with Handles clauses,
' and other code in the same assembly can reach the control. The fields only hold references;
' nothing here creates, sizes or places the controls.
Imports Elegant.Ui
Partial Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ToggleButton fields keep a pressed state that code can read, whereas the plain Button fields
    ''' only report clicks.
    ''' </summary>
    Friend WithEvents TOG_SlopeDrawBlockPTS As ToggleButton
    Friend WithEvents TOG_Slope_PickCenter As ToggleButton
    Friend WithEvents PopupMenu33 As PopupMenu
    Friend WithEvents TOG_SLP_ANAL_MP As ToggleButton
    Friend WithEvents TOG_SLP_ANAL_SPENCER As ToggleButton
    Friend WithEvents TOG_StoreIntermediateSurfaces As ToggleButton
    Friend WithEvents Separator41 As Separator
    Friend WithEvents PopupMenu34 As PopupMenu
    Friend WithEvents BTN_SLP_CENTER_RECT As Elegant.Ui.Button
    Friend WithEvents PopupMenu35 As PopupMenu
    Friend WithEvents BTN_SLP_SUR_CIRCULAR As Elegant.Ui.Button
    Friend WithEvents BTN_SLP_SUR_CIRC_ACTW As Elegant.Ui.Button
    ''' <summary>
    ''' Typed as ToggleButton although its neighbours are plain Buttons, so it alone in this run
    ''' keeps a pressed state.
    ''' </summary>
    Friend WithEvents BTN_SLP_SUR_CIRC_PASW As ToggleButton
    Friend WithEvents BTN_SLP_SUR_CIRC_ACTPASW As Elegant.Ui.Button
    Friend WithEvents Button6 As Elegant.Ui.Button
    Friend WithEvents BTN_SLP_SUR_USER As Elegant.Ui.Button
    Friend WithEvents BTN_SLP_CENTER_PT As Elegant.Ui.Button
    Friend WithEvents Separator44 As Separator
    ''' <summary>
    ''' Also a ToggleButton, while the similarly named BTN_SLP_CENTER_PT_REL below is a plain
    ''' Button.
    ''' </summary>
    Friend WithEvents BTN_SLP_CENTER_RECT_REL As ToggleButton
    Friend WithEvents BTN_SLP_CENTER_PT_REL As Elegant.Ui.Button
    Friend WithEvents PopupMenu36 As PopupMenu
    Friend WithEvents BTN_SLP_RAD_SINGLE As Elegant.Ui.Button
    Friend WithEvents BTN_SLP_RAD_2P As Elegant.Ui.Button
    Friend WithEvents BTN_SLP_RAD_2VAL As Elegant.Ui.Button
    Friend WithEvents Ribbon_SLP_Draw As RibbonGroup
    Friend WithEvents BTN_SLP_SUR_BLOCK As Elegant.Ui.Button
    Friend WithEvents RibbonGroup20 As RibbonGroup
    Friend WithEvents Ribbon_SlopeCode As RibbonGroup
    Friend WithEvents Panel11 As Elegant.Ui.Panel
    Friend WithEvents LAB_SlopeCode As Elegant.Ui.Label
    Friend WithEvents ButtonGroup12 As ButtonGroup
    ''' <summary>
    ''' The only CheckBox declared here, so its checked state can be read directly.
    ''' </summary>
    Friend WithEvents CHK_UseSlopeCode As Elegant.Ui.CheckBox
    Friend WithEvents Label12 As Elegant.Ui.Label
    Friend WithEvents Separator7 As Separator
    Friend WithEvents BTN_SelectSlopeCode As Elegant.Ui.Button
    Friend WithEvents PopupMenu5 As PopupMenu
    Friend WithEvents RBTM_SCODE_None As Elegant.Ui.Button
    Friend WithEvents Separator9 As Separator
    Friend WithEvents BTN_SelectSoilCode As Elegant.Ui.Button
    Friend WithEvents Separator20 As Separator
    Friend WithEvents RBTM_SCODE_EUR1 As Elegant.Ui.Button
    Friend WithEvents RBTM_SCODE_EUR2 As Elegant.Ui.Button
    Friend WithEvents Separator10 As Separator
    Friend WithEvents RBTM_SCODE_ITA1 As Elegant.Ui.Button
    Friend WithEvents RBTM_SCODE_ITA2 As Elegant.Ui.Button
    Friend WithEvents RBTM_SCODE_ITA3 As Elegant.Ui.Button
    Friend WithEvents Separator11 As Separator
End Class
