' Declares the controls and per-form state of a materials form: arrays of StructuralMaterial
' records, Integer index arrays, a file path string and a Boolean flag.
Imports NORNETO.MOD_Materials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any Handles clause in this class attach directly to these controls' events.
    ''' </summary>
    Friend WithEvents BTNNew As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    ''' <summary>
    ''' An ErrorProvider shows an icon beside a control once an error string is set for that
    ''' control.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Arrays declared without bounds stay Nothing until they are ReDim'd or assigned, so code that
    ''' reads them must allow for that.
    ''' </summary>
    Dim STM_Steel() As StructuralMaterial
    Dim STM_Conc() As StructuralMaterial
    Dim STM_Rebar() As StructuralMaterial
    'Left Lists
    Dim Msteel() As StructuralMaterial
    Dim MSnames() As String
    Dim Mconc() As StructuralMaterial
    Dim Mrebar() As StructuralMaterial
    Dim Muser() As StructuralMaterial
    Dim Mwood() As StructuralMaterial
    'And indexes for Grids
    Dim MCindex() As Integer
    Dim MSindex() As Integer
    Dim MRindex() As Integer
    Dim MUindex() As Integer
    Dim MWindex() As Integer
    Dim tempDataFile As String
    Dim GetVals As Boolean

End Class
