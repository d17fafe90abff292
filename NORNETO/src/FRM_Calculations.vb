' Declares the state and Windows Forms controls of a calculation-options dialog, including four
' tab pages (method, cantilever, multi-support, various), option radio buttons, text inputs, and
' OK and Cancel buttons. Controls are declared WithEvents so Handles clauses can bind their
' events. Plain Dim fields hold per-form data: a stage array, a count, edit flags, soil-code
' entries, a Boolean array and a section index.
Imports CBIOS_4_NET

Imports DeepExCloud
Imports NORNETO.ModMain

Partial Public Class FRM_Calculations
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unsized array, so it is Nothing until assigned or ReDim'd, and indexing it before then
    ''' throws.
    ''' </summary>
    Dim Stg() As Stage
    Dim GetValues As Boolean
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Class-level Dim fields are Private; this Integer starts at 0.
    ''' </summary>
    Dim Nst As Integer
    ''' <summary>
    ''' In VB.NET the As clause covers both names, so EditRight1 and EditBoth1 are both Boolean and
    ''' start False.
    ''' </summary>
    Dim EditRight1, EditBoth1 As Boolean
    Dim SL1() As General_SoilCode

    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents TXT_mClays As System.Windows.Forms.TextBox
    Friend WithEvents RB_FHWA As System.Windows.Forms.RadioButton
    Friend WithEvents CHK_ControlESP As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents TXT_mElastic As System.Windows.Forms.TextBox
    Friend WithEvents CHK_UseSlopeFSbasal As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Despite its prefix this is a CheckBox, so its Checked state does not exclude radio buttons
    ''' that share its container.
    ''' </summary>
    Friend WithEvents RB_Conventional As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Unsized like Stg and SL1, so it stays Nothing until assigned.
    ''' </summary>
    Dim LC1() As Boolean
    Dim nSectionCur As Integer

    ''' <summary>
    ''' IContainer is IDisposable, so components added to it can be released together when it is
    ''' disposed.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Tab_Method As System.Windows.Forms.TabPage
    Friend WithEvents Tab_Cantilever As System.Windows.Forms.TabPage
    Friend WithEvents Tab_MultiSupport As System.Windows.Forms.TabPage
    Friend WithEvents Tab_Various As System.Windows.Forms.TabPage
    Friend WithEvents RB_ActiveDrive As System.Windows.Forms.RadioButton
    Friend WithEvents RB_AtRestDrive As System.Windows.Forms.RadioButton
    Friend WithEvents RB_KoPass As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Passive As System.Windows.Forms.RadioButton
    Friend WithEvents RB_KoPassCustom As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Peck As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_KoPass As System.Windows.Forms.TextBox
    Friend WithEvents RB_Ka_Trapezoid As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_KaTrapezoid As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GRB_3 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_PrestALL As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_Pr2 As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Pr1 As System.Windows.Forms.TextBox
    Friend WithEvents RB_PrestThisStage As System.Windows.Forms.RadioButton
    Friend WithEvents RB_PrestFromTo As System.Windows.Forms.RadioButton
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RB_FreeEarth As System.Windows.Forms.RadioButton
    Friend WithEvents GRB_Cantilever As System.Windows.Forms.GroupBox
    Friend WithEvents GRB_Supports As System.Windows.Forms.GroupBox
    Friend WithEvents RB_AutoSupports As System.Windows.Forms.RadioButton
    Friend WithEvents RB_FE As System.Windows.Forms.RadioButton
    Friend WithEvents GRB_Resist As System.Windows.Forms.GroupBox
    Friend WithEvents GRB_Drive As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_HtriangKa As System.Windows.Forms.TextBox
    Friend WithEvents RB_FixedEarth As System.Windows.Forms.RadioButton
    Friend WithEvents RB_FixedSupports As System.Windows.Forms.RadioButton
    Friend WithEvents CHK_PreviousDX As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' ErrorProvider shows an icon beside a control once SetError gives that control a message.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents CHK_UseWallFRP As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_UseWallFRA As System.Windows.Forms.CheckBox
    Friend WithEvents TXT_KpDIV As System.Windows.Forms.TextBox
End Class
