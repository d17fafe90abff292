' Defines a dialog form whose designer-generated fields hold its controls: text boxes, buttons, a
' tab page, group boxes, radio buttons, a slave check box and drop-down with a popup menu of three
' buttons, and a data grid with three typed columns. The Dispose override releases the designer's
' component container before the base form cleans up. Private fields at the end hold counters,
' indices, working Wall and RT_Wall values and an initial X coordinate, available to every part of
' this partial class.
Imports System.ComponentModel
Imports ELEGANT_SUPP
Imports ELEGANT_SUPP.ModMain

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FRM_QuickWall
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even when disposing the component container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose call, not from a finalizer,
            ' and it may be Nothing when the form has no container-based components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events with Handles clauses, and Friend
    ''' lets code in the same assembly reach them.
    ''' </summary>
    Friend WithEvents TXT_Delta As Elegant.Ui.TextBox
    Friend WithEvents BTNcancel As Elegant.Ui.Button
    Friend WithEvents BTNok As Elegant.Ui.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents GRB_UndrainedSu As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_UndrainedSuPer As System.Windows.Forms.Label
    Friend WithEvents TXT_AdhesionSu As Elegant.Ui.TextBox
    Friend WithEvents GRB_WallElements As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_Bottom As Elegant.Ui.TextBox
    Friend WithEvents Label5 As Elegant.Ui.Label
    Friend WithEvents LAB_L18 As System.Windows.Forms.Label
    ''' <summary>
    ''' The grid's rows use the check box, combo box and text box columns declared below.
    ''' </summary>
    Friend WithEvents DGR As System.Windows.Forms.DataGridView
    Friend WithEvents BTN_ApplyForAllStages As Elegant.Ui.Button
    Friend WithEvents GRB_WE_POS As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_WE_Xoff As Elegant.Ui.TextBox
    Friend WithEvents TXT_WE_X As Elegant.Ui.TextBox
    Friend WithEvents LAB_L19 As System.Windows.Forms.Label
    Friend WithEvents RB_WE_POS_R As Elegant.Ui.RadioButton
    Friend WithEvents RB_WE_POS_L As Elegant.Ui.RadioButton
    Friend WithEvents RB_WE_POS_0 As Elegant.Ui.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents RB_WE_POS_2 As Elegant.Ui.RadioButton
    Friend WithEvents RB_WE_POS_3 As Elegant.Ui.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_IsSlave As Elegant.Ui.CheckBox
    Friend WithEvents Drop_DownSlave As Elegant.Ui.DropDown
    Friend WithEvents PopupMenu1 As Elegant.Ui.PopupMenu
    Friend WithEvents BTN_Slave_MainWall As Elegant.Ui.Button
    Friend WithEvents BTN_Slave_ElementMaster As Elegant.Ui.Button
    Friend WithEvents BTN_Slave_ElementsSlave As Elegant.Ui.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_PROP As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents COL_T As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' These fields are not created by the designer, so they start at zero, False or Nothing until
    ''' the form's code assigns them.
    ''' </summary>
    Private nDS As Integer
    Private MyWindex As Integer
    Private nSec As Integer
    Private Wtemp As ModMain.Wall
    Private Rtemp As MOD_RT_WALL.RT_Wall
    Public Getvalues As Boolean
    Private XwallInitial As Double
    Private iSec As Integer
End Class
