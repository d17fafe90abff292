''' <summary>
''' Edits a list of soil codes, one row per code: whether it is used, its name, the name of its
''' case and its partial factors. The caller passes one array per column, indexed by code. The
''' work is done inside the constructor: after OK every array is replaced by the edited one (codes
''' may have been added or deleted, so all come back with the same new length) and Accepted is
''' set True; after Cancel the arrays and Accepted are left as they were.
''' </summary>
Public Class FRM_SoilCodes
    ''' <summary>
    ''' Set True only by OK.
    ''' </summary>
    Public GetValues As Boolean = False

    ' Grid columns, in the order of the constructor's factor arguments after the case name.
    Const COL_Use As Integer = 0
    Const COL_Name As Integer = 1
    Const COL_Case As Integer = 2
    Const COL_Fr As Integer = 3
    Const COL_C As Integer = 4
    Const COL_Su As Integer = 5
    Const COL_Wall As Integer = 6
    Const COL_AnchT As Integer = 7
    Const COL_AnchP As Integer = 8
    Const COL_LV As Integer = 9
    Const COL_LP As Integer = 10
    Const COL_EQ As Integer = 11
    Const COL_gSTAB As Integer = 12
    Const COL_gDSTAB As Integer = 13
    Const COL_RES As Integer = 14
    Const COL_WaterDR As Integer = 15
    Const COL_WaterRES As Integer = 16
    Const COL_HYDgSTAB As Integer = 17
    Const COL_HYDgDST As Integer = 18
    Const COL_DR As Integer = 19
    Const COL_Global As Integer = 20

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New(ByRef UseCode() As Boolean, ByRef SName() As String, ByRef SCName() As String,
                   ByRef FR() As Double, ByRef C() As Double, ByRef SU() As Double, ByRef WA() As Double,
                   ByRef AT() As Double, ByRef AP() As Double, ByRef LV() As Double, ByRef LP() As Double,
                   ByRef EQ() As Double, ByRef Accepted As Boolean,
                   ByRef gSTAB() As Double, ByRef gDSTAB() As Double, ByRef RES() As Double,
                   ByRef WaterDR() As Double, ByRef WaterRES() As Double,
                   ByRef HYDgSTAB() As Double, ByRef HYDgDST() As Double, ByRef DR() As Double,
                   ByRef UseGlobalMultiplierInParatie() As Boolean)
        Dim i, k, N As Integer
        InitializeComponent()
        InitFormLocale()
        Create_TableCols()
        N = -1
        If SName IsNot Nothing Then N = SName.GetUpperBound(0)
        For i = 0 To N
            k = DGR.Rows.Add()
            With DGR.Rows(k)
                ' A code past the end of the use flags counts as not used.
                .Cells(COL_Use).Value = ArrB(UseCode, i)
                .Cells(COL_Name).Value = SName(i)
                .Cells(COL_Case).Value = ArrS(SCName, i)
                .Cells(COL_Fr).Value = ArrD(FR, i)
                .Cells(COL_C).Value = ArrD(C, i)
                .Cells(COL_Su).Value = ArrD(SU, i)
                .Cells(COL_Wall).Value = ArrD(WA, i)
                .Cells(COL_AnchT).Value = ArrD(AT, i)
                .Cells(COL_AnchP).Value = ArrD(AP, i)
                .Cells(COL_LV).Value = ArrD(LV, i)
                .Cells(COL_LP).Value = ArrD(LP, i)
                .Cells(COL_EQ).Value = ArrD(EQ, i)
                .Cells(COL_gSTAB).Value = ArrD(gSTAB, i)
                .Cells(COL_gDSTAB).Value = ArrD(gDSTAB, i)
                .Cells(COL_RES).Value = ArrD(RES, i)
                .Cells(COL_WaterDR).Value = ArrD(WaterDR, i)
                .Cells(COL_WaterRES).Value = ArrD(WaterRES, i)
                .Cells(COL_HYDgSTAB).Value = ArrD(HYDgSTAB, i)
                .Cells(COL_HYDgDST).Value = ArrD(HYDgDST, i)
                .Cells(COL_DR).Value = ArrD(DR, i)
                .Cells(COL_Global).Value = ArrB(UseGlobalMultiplierInParatie, i)
            End With
        Next
        ' Blocks until OK or Cancel hides the form. Values are written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            N = DGR.Rows.Count - 1
            ReDim UseCode(N)
            ReDim SName(N)
            ReDim SCName(N)
            ReDim FR(N) : ReDim C(N) : ReDim SU(N) : ReDim WA(N)
            ReDim AT(N) : ReDim AP(N) : ReDim LV(N) : ReDim LP(N) : ReDim EQ(N)
            ReDim gSTAB(N) : ReDim gDSTAB(N) : ReDim RES(N)
            ReDim WaterDR(N) : ReDim WaterRES(N) : ReDim HYDgSTAB(N) : ReDim HYDgDST(N) : ReDim DR(N)
            ReDim UseGlobalMultiplierInParatie(N)
            For i = 0 To N
                With DGR.Rows(i)
                    UseCode(i) = CBool(.Cells(COL_Use).Value)
                    SName(i) = CStr(.Cells(COL_Name).Value)
                    SCName(i) = CStr(.Cells(COL_Case).Value)
                    FR(i) = CDbl(.Cells(COL_Fr).Value)
                    C(i) = CDbl(.Cells(COL_C).Value)
                    SU(i) = CDbl(.Cells(COL_Su).Value)
                    WA(i) = CDbl(.Cells(COL_Wall).Value)
                    AT(i) = CDbl(.Cells(COL_AnchT).Value)
                    AP(i) = CDbl(.Cells(COL_AnchP).Value)
                    LV(i) = CDbl(.Cells(COL_LV).Value)
                    LP(i) = CDbl(.Cells(COL_LP).Value)
                    EQ(i) = CDbl(.Cells(COL_EQ).Value)
                    gSTAB(i) = CDbl(.Cells(COL_gSTAB).Value)
                    gDSTAB(i) = CDbl(.Cells(COL_gDSTAB).Value)
                    RES(i) = CDbl(.Cells(COL_RES).Value)
                    WaterDR(i) = CDbl(.Cells(COL_WaterDR).Value)
                    WaterRES(i) = CDbl(.Cells(COL_WaterRES).Value)
                    HYDgSTAB(i) = CDbl(.Cells(COL_HYDgSTAB).Value)
                    HYDgDST(i) = CDbl(.Cells(COL_HYDgDST).Value)
                    DR(i) = CDbl(.Cells(COL_DR).Value)
                    UseGlobalMultiplierInParatie(i) = CBool(.Cells(COL_Global).Value)
                End With
            Next
            Accepted = True
        End If
        MyBase.Dispose()
    End Sub

    Private Function ArrD(ByRef A() As Double, ByVal i As Integer) As String
        If A Is Nothing Then Return "1"
        If i > A.GetUpperBound(0) Then Return "1"
        Return CStr(A(i))
    End Function

    Private Function ArrS(ByRef A() As String, ByVal i As Integer) As String
        If A Is Nothing Then Return ""
        If i > A.GetUpperBound(0) Then Return ""
        Return A(i)
    End Function

    Private Function ArrB(ByRef A() As Boolean, ByVal i As Integer) As Boolean
        If A Is Nothing Then Return False
        If i > A.GetUpperBound(0) Then Return False
        Return A(i)
    End Function

    Private Sub Create_TableCols()
        Dim i As Integer
        Dim Titles() As String = {"Use", "Code", "Case", "Fr", "c'", "Su", "Wall", "Anch. T", "Anch. P", "Live V", "Live P", "Seismic", "g stab.", "g destab.", "Resist.", "Water drive", "Water resist.", "Hydr. g stab.", "Hydr. g destab.", "Drive earth", "Paratie global"}
        DGR.Columns.Clear()
        For i = 0 To Titles.GetUpperBound(0)
            If i = COL_Use Or i = COL_Global Then
                Dim CB As New System.Windows.Forms.DataGridViewCheckBoxColumn
                CB.HeaderText = Titles(i)
                CB.Width = 50
                DGR.Columns.Add(CB)
            Else
                Dim CT As New System.Windows.Forms.DataGridViewTextBoxColumn
                CT.HeaderText = Titles(i)
                If i = COL_Name Or i = COL_Case Then CT.Width = 110 Else CT.Width = 50
                DGR.Columns.Add(CT)
            End If
        Next
        DGR.Columns(COL_Name).Frozen = True
    End Sub

    ''' <summary>
    ''' Every code needs a name, and every factor must be a number greater than zero.
    ''' </summary>
    Private Function AllValuesValid() As Boolean
        Dim i, j As Integer
        Dim msg As String = ""
        For i = 0 To DGR.Rows.Count - 1
            If Trim(CStr(DGR.Rows(i).Cells(COL_Name).Value)) = "" Then
                msg = "Code " & (i + 1) & ": enter a name"
                Exit For
            End If
            For j = COL_Fr To COL_DR
                Dim s As String = CStr(DGR.Rows(i).Cells(j).Value)
                If Not IsNumeric(s) OrElse CDbl(s) <= 0 Then
                    msg = "Code " & (i + 1) & ", " & DGR.Columns(j).HeaderText & ": enter a factor greater than zero"
                    Exit For
                End If
            Next
            If msg <> "" Then Exit For
        Next
        ErrorProvider1.SetError(DGR, msg)
        Return msg = ""
    End Function

    Private Sub BTN_Add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Add.Click
        ' The new code starts as a copy of the current row, or with all factors 1 in an empty list.
        Dim j As Integer
        Dim r As Integer = -1
        If DGR.CurrentCell IsNot Nothing Then r = DGR.CurrentCell.RowIndex
        If r < 0 And DGR.Rows.Count > 0 Then r = DGR.Rows.Count - 1
        Dim k As Integer = DGR.Rows.Add()
        If r >= 0 Then
            For j = 0 To DGR.Columns.Count - 1
                DGR.Rows(k).Cells(j).Value = DGR.Rows(r).Cells(j).Value
            Next
            DGR.Rows(k).Cells(COL_Name).Value = CStr(DGR.Rows(r).Cells(COL_Name).Value) & " (copy)"
        Else
            DGR.Rows(k).Cells(COL_Use).Value = False
            DGR.Rows(k).Cells(COL_Name).Value = "Code " & (k + 1)
            DGR.Rows(k).Cells(COL_Case).Value = "Case 1"
            For j = COL_Fr To COL_DR
                DGR.Rows(k).Cells(j).Value = "1"
            Next
            DGR.Rows(k).Cells(COL_Global).Value = False
        End If
    End Sub

    Private Sub BTN_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Delete.Click
        ' One code always stays.
        If DGR.Rows.Count <= 1 Then Exit Sub
        If DGR.CurrentCell Is Nothing Then Exit Sub
        DGR.Rows.RemoveAt(DGR.CurrentCell.RowIndex)
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        DGR.EndEdit()
        If Not AllValuesValid() Then Exit Sub
        GetValues = True
        ' DialogResult ends ShowDialog and enables the owner again; control returns to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
