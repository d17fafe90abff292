Partial Class FRM_Slabs
    Inherits System.Windows.Forms.Form

    Private MySL1() As MOD_Slabs.Slab
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private getValues As Boolean
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents CBX_ConcMat As System.Windows.Forms.ComboBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents CBX_RebarMat As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LAB_W1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CorrelationValuePicker1 As correlationControl.CorrelationValuePicker
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents RBTN_New1 As Elegant.Ui.Button
    Friend WithEvents RBTN_Delete1 As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner

#Region "Windows Form Designer generated code "
    Friend WithEvents TXT_Wload As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents EfgGroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_RV_sH As Elegant.Ui.TextBox
    Friend WithEvents TXT_RV_sV As Elegant.Ui.TextBox
    Friend WithEvents TXT_RV_As As Elegant.Ui.TextBox
    Friend WithEvents CBX_Rv As Elegant.Ui.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LAB_D22 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents LAB_A6 As System.Windows.Forms.Label
    Friend WithEvents LAB_D23 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Dim nSectionCur As Integer
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RB_IsCustom As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_tf As System.Windows.Forms.TextBox
    Friend WithEvents TXT_tfLab As System.Windows.Forms.Label
    Friend WithEvents TXT_Bf As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TXT_Ixx As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TXT_Afix As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TXT_D As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents BTN_FreeColor As System.Windows.Forms.Button
    Friend WithEvents TXT_Fall As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Fmax As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents LST_Slabs As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TXT_E As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ErrorProvider2 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents BTN_Recalculate As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents CBX_Fc As System.Windows.Forms.ComboBox
    Friend WithEvents TXT_AsBot As System.Windows.Forms.TextBox
    Friend WithEvents TXT_AsTop As System.Windows.Forms.TextBox
    Friend WithEvents TXT_NRbot As System.Windows.Forms.TextBox
    Friend WithEvents CBX_Rbot As System.Windows.Forms.ComboBox
    Friend WithEvents TXT_NRtop As System.Windows.Forms.TextBox
    Friend WithEvents CBX_Rtop As System.Windows.Forms.ComboBox
    Friend WithEvents TXT_Bw As System.Windows.Forms.TextBox
    Friend WithEvents CBX_fy As System.Windows.Forms.ComboBox
    Friend WithEvents RB_IsTslab As System.Windows.Forms.RadioButton
    Friend WithEvents RB_IsRect As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_Cbot As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Ctop As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents TXT_Mmax As System.Windows.Forms.TextBox
    Friend WithEvents LAB_E As System.Windows.Forms.Label
    Friend WithEvents LAB_Fc1 As System.Windows.Forms.Label
    Friend WithEvents LAB_Fc2 As System.Windows.Forms.Label
    Friend WithEvents LAB_A3 As System.Windows.Forms.Label
    Friend WithEvents LAB_A2 As System.Windows.Forms.Label
    Friend WithEvents LAB_L4 As System.Windows.Forms.Label
    Friend WithEvents LAB_L3 As System.Windows.Forms.Label
    Friend WithEvents LAB_L2 As System.Windows.Forms.Label
    Friend WithEvents LAB_I1 As System.Windows.Forms.Label
    Friend WithEvents LAB_A1 As System.Windows.Forms.Label
    Friend WithEvents LAB_L1 As System.Windows.Forms.Label
    Friend WithEvents LAB_L6 As System.Windows.Forms.Label
    Friend WithEvents LAB_L5 As System.Windows.Forms.Label
    Friend WithEvents LAB_M1 As System.Windows.Forms.Label
    Friend WithEvents LAB_F2 As System.Windows.Forms.Label
    Friend WithEvents LAB_F1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TXT_RED_Smax As System.Windows.Forms.TextBox
    Friend WithEvents TXT_RED_Smin As System.Windows.Forms.TextBox
    Friend WithEvents TXT_RED_Dmax As System.Windows.Forms.TextBox
    Friend WithEvents CHK_RED_IncreaseSlab As System.Windows.Forms.CheckBox
    Friend WithEvents TXT_RED_DS As System.Windows.Forms.TextBox
    Friend WithEvents TXT_RED_DSslab As System.Windows.Forms.TextBox
#End Region

End Class
