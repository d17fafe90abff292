''' <summary>
''' Edits a surface line (layer line, pore pressure line, custom slope or water surface, facing
''' line): its name and points, and for a layer line of the section its soil type, for a pore
''' pressure line its pressure at the stage. The work is done inside the constructor: after OK the
''' line the caller passed is changed in place, and the form is disposed.
''' </summary>
Public Class FRM_EditSurfaceLine
    ''' <summary>
    ''' Set True only by OK.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim StageCur As Integer
    Dim IsLayerLine As Boolean
    Dim IsPorePressureLine As Boolean

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' SL is the line edited, DS and nDS its design section, MyN the stage whose soil type or
    ''' pressure is shown.
    ''' </summary>
    Friend Sub New(ByRef SL As ModBorings.SurfaceLine, ByRef DS As MOD_DesignSections.DesignSection, ByRef nDS As Integer, ByRef MyN As Integer)
        Dim i As Integer
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nDS
        StageCur = MyN
        If SL Is Nothing Then
            MyBase.Dispose()
            Exit Sub
        End If
        ' The kind of line is found from where the section holds it.
        If DS.LayerLines IsNot Nothing Then
            For i = 0 To DS.LayerLines.GetUpperBound(0)
                If DS.LayerLines(i) Is SL Then IsLayerLine = True
            Next
        End If
        If DS.PorePressureLines IsNot Nothing Then
            For i = 0 To DS.PorePressureLines.GetUpperBound(0)
                If DS.PorePressureLines(i) Is SL Then IsPorePressureLine = True
            Next
        End If
        Create_TableCols(DS.MyInfo)
        UpdateLineForm(SL, DS.MyInfo)
        ' Blocks until OK or Cancel hides the form. Values are written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            GetLine(SL)
            DS.IsCalculated = False
        End If
        MyBase.Dispose()
    End Sub

    Private Sub Create_TableCols(ByRef MyI As MODprojectInfo.ProjectInformation)
        DGR.Columns.Clear()
        DGR.Columns.Add("COL_X", "X (" & MyI.UnitL & ")")
        DGR.Columns.Add("COL_Z", "Z (" & MyI.UnitL & ")")
        DGR.Columns(0).Width = 130
        DGR.Columns(1).Width = 130
    End Sub

    Private Sub UpdateLineForm(ByRef SL As ModBorings.SurfaceLine, ByRef MyI As MODprojectInfo.ProjectInformation)
        Dim i, k As Integer
        TXT_Name.Text = SL.MyName
        If SL.PT IsNot Nothing Then
            For i = 0 To SL.PT.GetUpperBound(0)
                k = DGR.Rows.Add()
                DGR.Rows(k).Cells(0).Value = CStr(SL.PT(i).X)
                DGR.Rows(k).Cells(1).Value = CStr(SL.PT(i).Y)
            Next
        End If
        CMB_Soil.Visible = False
        TXT_Property.Visible = False
        LAB_U_Property.Visible = False
        If IsLayerLine Then
            ' The soil below the line; per stage when the line uses stage soils (ReturnMyIndex).
            LAB_Property.Text = "Soil type below"
            If SL.UseAllStages And SL.IndexST IsNot Nothing Then LAB_Property.Text &= " (stage " & StageCur & ")"
            CMB_Soil.Visible = True
            For i = 1 To Soils.GetUpperBound(0)
                CMB_Soil.Items.Add(CStr(i) & ": " & Soils(i).Name)
            Next
            k = SL.ReturnMyIndex(SL, StageCur)
            If k >= 1 And k <= Soils.GetUpperBound(0) Then CMB_Soil.SelectedIndex = k - 1
        ElseIf IsPorePressureLine Then
            LAB_Property.Text = "Pore pressure (stage " & StageCur & ")"
            TXT_Property.Visible = True
            LAB_U_Property.Visible = True
            LAB_U_Property.Text = MyI.UnitS
            TXT_Property.Text = "0"
            If SL.Property1 IsNot Nothing Then
                If StageCur <= SL.Property1.GetUpperBound(0) Then TXT_Property.Text = CStr(SL.Property1(StageCur))
            End If
        Else
            LAB_Property.Visible = False
        End If
    End Sub

    ''' <summary>Writes the name, the points and the soil type or pressure into SL.</summary>
    Private Sub GetLine(ByRef SL As ModBorings.SurfaceLine)
        Dim i, N As Integer
        SL.MyName = TXT_Name.Text
        N = DGR.Rows.Count - 1
        ReDim SL.PT(N)
        For i = 0 To N
            SL.PT(i).X = CDbl(DGR.Rows(i).Cells(0).Value)
            SL.PT(i).Y = CDbl(DGR.Rows(i).Cells(1).Value)
        Next
        If IsLayerLine And CMB_Soil.SelectedIndex >= 0 Then
            If SL.UseAllStages And SL.IndexST IsNot Nothing Then
                If StageCur <= SL.IndexST.GetUpperBound(0) Then SL.IndexST(StageCur) = CMB_Soil.SelectedIndex + 1
            Else
                SL.Index = CMB_Soil.SelectedIndex + 1
            End If
        End If
        If IsPorePressureLine Then
            If SL.Property1 Is Nothing Then ReDim SL.Property1(StageCur)
            If StageCur > SL.Property1.GetUpperBound(0) Then ReDim Preserve SL.Property1(StageCur)
            SL.Property1(StageCur) = CDbl(TXT_Property.Text)
        End If
    End Sub

    ''' <summary>
    ''' Every point needs numeric X and Z, X may not decrease from one point to the next, and a
    ''' line needs two points.
    ''' </summary>
    Private Function AllValuesValid() As Boolean
        Dim i As Integer
        Dim msg As String = ""
        If DGR.Rows.Count < 2 Then msg = "A line needs at least two points"
        For i = 0 To DGR.Rows.Count - 1
            If msg <> "" Then Exit For
            If Not IsNumeric(CStr(DGR.Rows(i).Cells(0).Value)) Or Not IsNumeric(CStr(DGR.Rows(i).Cells(1).Value)) Then
                msg = "Point " & (i + 1) & ": enter numeric X and Z"
            ElseIf i > 0 AndAlso CDbl(DGR.Rows(i).Cells(0).Value) < CDbl(DGR.Rows(i - 1).Cells(0).Value) Then
                msg = "Point " & (i + 1) & ": X must not be smaller than the X of point " & i
            End If
        Next
        If msg <> "" Then
            ErrorProvider1.SetError(DGR, msg)
            Return False
        End If
        ErrorProvider1.SetError(DGR, "")
        If IsPorePressureLine Then
            If Not IsNumeric(TXT_Property.Text) Then
                ErrorProvider1.SetError(TXT_Property, "Enter a numeric value")
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub TXT_Property_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Property.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Property_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Property.Validating
        If sender.Text.Length = 0 Or Not IsNumeric(sender.Text) Then
            e.Cancel = True
            ErrorProvider1.SetError(sender, "Enter a numeric value")
        End If
    End Sub

    Private Sub BTN_AddPoint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_AddPoint.Click
        ' The new point goes after the current row, halfway to the next point, or one length
        ' unit further at the end of the line.
        Dim r As Integer = DGR.Rows.Count - 1
        If DGR.CurrentCell IsNot Nothing Then r = DGR.CurrentCell.RowIndex
        Dim X, Z As Double
        If r >= 0 Then
            If IsNumeric(CStr(DGR.Rows(r).Cells(0).Value)) Then X = CDbl(DGR.Rows(r).Cells(0).Value)
            If IsNumeric(CStr(DGR.Rows(r).Cells(1).Value)) Then Z = CDbl(DGR.Rows(r).Cells(1).Value)
            If r < DGR.Rows.Count - 1 AndAlso IsNumeric(CStr(DGR.Rows(r + 1).Cells(0).Value)) AndAlso IsNumeric(CStr(DGR.Rows(r + 1).Cells(1).Value)) Then
                X = (X + CDbl(DGR.Rows(r + 1).Cells(0).Value)) / 2
                Z = (Z + CDbl(DGR.Rows(r + 1).Cells(1).Value)) / 2
            Else
                X += 1
            End If
        End If
        DGR.Rows.Insert(r + 1, 1)
        DGR.Rows(r + 1).Cells(0).Value = CStr(X)
        DGR.Rows(r + 1).Cells(1).Value = CStr(Z)
    End Sub

    Private Sub BTN_DeletePoint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_DeletePoint.Click
        ' Two points always stay.
        If DGR.Rows.Count <= 2 Then Exit Sub
        If DGR.CurrentCell Is Nothing Then Exit Sub
        DGR.Rows.RemoveAt(DGR.CurrentCell.RowIndex)
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        DGR.EndEdit()
        If Not AllValuesValid() Then Exit Sub
        GetValues = True
        ' Setting DialogResult and hiding end ShowDialog, and control returns to the constructor.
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
