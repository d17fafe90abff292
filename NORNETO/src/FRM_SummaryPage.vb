' Designer-generated part of a Windows Forms form that declares twelve DataGridView text columns,
' reachable across the assembly, plus three private fields.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_SummaryPage
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets code elsewhere in the assembly reach each column and lets Handles
    ''' clauses attach to its events; each column is Nothing until assigned.
    ''' </summary>
    Friend WithEvents COL_Lag_Mat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Lag_Span As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Lag_P As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_LAG_Axial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Lag_M As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Lag_V As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Lag_Mcap As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Lag_Vcap As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Lag_FS_M As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Lag_FS_V As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_SigmaRi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_SigmaRout As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' A class-level Dim is a Private field, so both integers start at 0.
    ''' </summary>
    Dim nSectionCur As Integer
    Dim nWall As Integer
    ''' <summary>
    ''' The array starts as Nothing, so reading an element or its Length before assignment throws.
    ''' </summary>
    Dim tabPages As TabPage()
End Class
