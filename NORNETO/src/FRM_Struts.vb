' Holds the state and controls of a Windows Forms dialog: an array of MOD_Struts.Strut records, a
' Boolean, a String and WithEvents references to check boxes, combo boxes, text boxes, labels,
' group boxes, a tab control, a picture box, a list box and Elegant.Ui buttons and panel.
Partial Public Class FRM_Struts
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is assigned or ReDim'd, and
    ''' indexing it before then throws a NullReferenceException.
    ''' </summary>
    Dim MyST1() As MOD_Struts.Strut
    Dim GetValues As Boolean
    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events through Handles clauses, and
    ''' assigning a different control to the field moves those handlers onto it.
    ''' </summary>
    Friend WithEvents CHK_FillWithConcrete As System.Windows.Forms.CheckBox
    Friend WithEvents CBX_Fc As System.Windows.Forms.ComboBox
    Friend WithEvents TXT_Econc As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents LAB_Fc1 As System.Windows.Forms.Label
    Friend WithEvents LAB_Fc2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents CBX_ConcMat As System.Windows.Forms.ComboBox
    Friend WithEvents CBX_SteelMat As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_ManualEdit As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RBTN_Delete1 As Elegant.Ui.Button
    Friend WithEvents RBTN_New1 As Elegant.Ui.Button
    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents EfgGroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CHK_ModelAsElastic As System.Windows.Forms.CheckBox
    Friend WithEvents BTN_ApplySection As Elegant.Ui.Button
    ''' <summary>
    ''' Starts as Nothing, which VB comparisons and the &amp; operator treat like an empty string,
    ''' but calling its String methods before assignment throws.
    ''' </summary>
    Dim AllText As String
    ''' <summary>
    ''' Disposing this container also disposes each component added to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TXT_Afix As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents D_D As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents BTN_FreeColor As Button
    Friend WithEvents TXT_Fall As TextBox
    Friend WithEvents TXT_Fmax As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents LST_Struts As ListBox
    Friend WithEvents TXT_Fy As TextBox
    Friend WithEvents TXT_D As TextBox

End Class
