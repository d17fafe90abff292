<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so a method in any part of this partial class can
    ''' handle that control's events with a Handles clause.
    ''' </summary>
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As Elegant.Ui.Panel
    Friend WithEvents LAB_SLAB_ENVELOPES As System.Windows.Forms.Label
    Friend WithEvents CHK_AllowTension As Elegant.Ui.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Drop_DownSlave As Elegant.Ui.DropDown
    Friend WithEvents CHK_IsSlave As Elegant.Ui.CheckBox
    Friend WithEvents PopupMenu2 As Elegant.Ui.PopupMenu
    Friend WithEvents BTN_SlaveNo As Elegant.Ui.Button
    Friend WithEvents BTN_SlaveYes As Elegant.Ui.Button
    Friend WithEvents CHK_TreatAsBaseSlab As Elegant.Ui.CheckBox
    Friend WithEvents TXT_Ubotton As System.Windows.Forms.Label
    Friend WithEvents LAB_WL1 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    ''' <summary>
    ''' The grid's columns are the four DataGridViewTextBoxColumn fields declared just below it.
    ''' </summary>
    Friend WithEvents DGV_SLabs As System.Windows.Forms.DataGridView
    Friend WithEvents COL_P As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_M As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_V As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_RAT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CHK_ChangeType As Elegant.Ui.CheckBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents CBX_Permanent As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TXT_GeoCalc As System.Windows.Forms.Label
    Friend WithEvents TXT_STR_Calc As System.Windows.Forms.Label
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents CHK_Slab_ApplySameLoad As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' At class level, Dim makes these fields Private, so only code in this class, across its
    ''' partial files, can read or set them.
    ''' </summary>
    Dim MySP As ModMain.Support
    Dim MyP1 As Point
    ''' <summary>
    ''' These Double bounds, like the Integer fields below, hold zero until code assigns them.
    ''' </summary>
    Dim MyXmin As Double
    Dim MyXmax As Double
    Dim MyZmin As Double
    Dim MyZmax As Double
    Dim tempMatType As Integer
    Dim tempMatIndex As Integer
    Dim nSectionCur As Integer
    Dim MyStage1 As Integer
    Dim MySPindexNew As Integer
End Class
