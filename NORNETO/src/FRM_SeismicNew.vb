Imports Elegant.Ui
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend gives every type in the same assembly direct access to these controls. WithEvents
    ''' lets methods bind to their events with Handles clauses, and assigning a new object to one of
    ''' these fields moves those bindings to the new object.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SETR_To1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETR_AdmitableDX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetR_AdmitableDX_EQ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CNTM_Stopo As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents T1_St As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents T2_St As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents T3_St As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents T4_St As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These buttons, text boxes, labels, check boxes, radio buttons and panels come from the
    ''' Elegant.Ui library, not from System.Windows.Forms. Code that casts them to WinForms control
    ''' types must use the Elegant.Ui types instead.
    ''' </summary>
    Friend WithEvents BTN_VmaxByAmax As Elegant.Ui.Button
    Friend WithEvents BTN_EQ_R As Elegant.Ui.Button
    Friend WithEvents BTN_EQ_St As Elegant.Ui.Button
    Friend WithEvents BTN_EQ_S As Elegant.Ui.Button
    Friend WithEvents BTN_I As Elegant.Ui.Button
    Friend WithEvents BTN_aBase As Elegant.Ui.Button
    Friend WithEvents TXT_EQ_B As Elegant.Ui.TextBox
    Friend WithEvents Label15 As Elegant.Ui.Label
    Friend WithEvents CH_UseEQ As Elegant.Ui.CheckBox
    Friend WithEvents Label23 As Elegant.Ui.Label
    Friend WithEvents Label22 As Elegant.Ui.Label
    Friend WithEvents RB_BuildingCode As Elegant.Ui.RadioButton
    ''' <summary>
    ''' A ContextMenuStrip shows only when it is assigned to a control's ContextMenuStrip property
    ''' or opened from code.
    ''' </summary>
    Friend WithEvents CNTM_R As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BTN_ComputeAx As Elegant.Ui.Button
    Friend WithEvents RB_WoodManual As Elegant.Ui.RadioButton
    Friend WithEvents Panel3 As Elegant.Ui.Panel
    Friend WithEvents Panel5 As Elegant.Ui.Panel
    Friend WithEvents Panel4 As Elegant.Ui.Panel
    Friend WithEvents S_CatC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents S_catF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents S_CatD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents S_CatOtherOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zone5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoneOther As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TXT_EQ_Fo As Elegant.Ui.TextBox
    Friend WithEvents LAB_Fo As Elegant.Ui.Label
    Friend WithEvents CHK_EQ_HydroPressures As Elegant.Ui.CheckBox
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents Panel6 As Elegant.Ui.Panel
    ''' <summary>
    ''' Label25 and Label28 are plain System.Windows.Forms labels, unlike the Elegant.Ui labels
    ''' around them, so their styling does not follow the Elegant.Ui controls.
    ''' </summary>
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    ''' <summary>
    ''' An ErrorProvider keeps its mark beside a control only while an error message is set for that
    ''' control, so a message that is never cleared stays visible.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' Label29 is an Elegant.Ui label, like most labels on this form.
    ''' </summary>
    Friend WithEvents Label29 As Elegant.Ui.Label

    ''' <summary>
    ''' Dim at class level declares a Private instance field, so each form instance keeps its own
    ''' copy. Nst starts at 0 until code assigns it.
    ''' </summary>
    Dim Nst As Integer
    ''' <summary>
    ''' These Boolean fields start as False in each new form instance.
    ''' </summary>
    Dim EditRight1 As Boolean
    Dim EditBoth1 As Boolean
    ''' <summary>
    ''' OptionSelect1 starts at 0. Any code that reads it before it is set sees 0, not a chosen
    ''' option.
    ''' </summary>
    Dim OptionSelect1 As Integer
    Dim PARATIE_OKB As Boolean
End Class
