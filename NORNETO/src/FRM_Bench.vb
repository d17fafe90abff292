''' <summary>
''' Replaces the left or right ground surface of a design section by a slope (BenchType 0) or a
''' bench (BenchType 2): level at the wall for the bench width, then a slope of the given height
''' and angle, then level again out to the far end of the surface. The work is done inside the
''' constructor, so the caller gets back a form that has already been disposed.
''' </summary>
Public Class FRM_Bench
    ''' <summary>
    ''' Set True only by OK.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim StageCur As Integer
    Dim IsLeft As Boolean
    Dim BenchType As Integer
    Dim nW1 As Integer

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' LeftSide picks the surface, MyType is 2 for a bench and 0 for a slope, MyN the stage, nW
    ''' the wall (0 edits Stages, 1 edits StagesR) and nSection the design section.
    ''' </summary>
    Public Sub New(ByVal LeftSide As Boolean, ByVal MyType As Integer, ByRef MyN As Integer, ByRef nW As Integer, ByRef nSection As Integer)
        Dim i, n1, n2 As Integer
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nSection
        StageCur = MyN
        IsLeft = LeftSide
        BenchType = MyType
        nW1 = nW
        If nW1 <> 1 Or DesignSections(nSectionCur).MyWall.GetUpperBound(0) < 1 Then nW1 = 0
        Dim MyI As MODprojectInfo.ProjectInformation = DesignSections(nSectionCur).MyInfo
        LAB_U_L1.Text = MyI.UnitL
        LAB_U_L2.Text = MyI.UnitL
        LAB_U_L3.Text = MyI.UnitL
        Me.Text = Me.Text & " Stage: " & StageCur
        TXT_Pr1.Text = CStr(StageCur)
        TXT_Pr2.Text = CStr(DesignSections(nSectionCur).Stages.GetUpperBound(0))
        RB_ThisStage.Checked = True
        TXT_Pr1.Enabled = False
        TXT_Pr2.Enabled = False
        UpdateMyBenchForm(GetStage(StageCur))
        ' Blocks until OK or Cancel hides the form. Values are written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            n1 = StageCur
            n2 = StageCur
            If RB_AllStages.Checked Then
                n1 = 0
                n2 = DesignSections(nSectionCur).Stages.GetUpperBound(0)
            End If
            If RB_FromTo.Checked Then
                n1 = CInt(TXT_Pr1.Text)
                n2 = CInt(TXT_Pr2.Text)
            End If
            For i = n1 To n2
                SetBenchSurface(i)
            Next
            DesignSections(nSectionCur).IsCalculated = False
            MOD_DesignSections.ExamineAllLinks(nSectionCur, DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Function GetStage(ByVal n As Integer) As ModMain.Stage
        If nW1 = 1 Then Return DesignSections(nSectionCur).StagesR(n)
        Return DesignSections(nSectionCur).Stages(n)
    End Function

    ''' <summary>
    ''' Shows the surface as it is: the wall point's level, and as height the difference to the
    ''' far end.
    ''' </summary>
    Private Sub UpdateMyBenchForm(ByVal ST As ModMain.Stage)
        Dim Zwall, Zfar As Double
        If IsLeft Then
            ' The left surface runs from its far end to the wall, the right one from the wall out.
            Zwall = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
            Zfar = ST.SurfaceL(0).Y
            LAB_Info.Text = "Left side surface"
        Else
            Zwall = ST.SurfaceR(0).Y
            Zfar = ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).Y
            LAB_Info.Text = "Right side surface"
        End If
        TXT_Zwall.Text = CStr(Zwall)
        TXT_H.Text = CStr(Zfar - Zwall)
        TXT_Bench.Text = "0"
        TXT_Angle.Text = "45"
        If BenchType = 0 Then
            ' A slope starts at the wall, so there is no bench width.
            TXT_Bench.Visible = False
            LAB_Bench.Visible = False
            LAB_U_L2.Visible = False
            LAB_Info.Text &= ": slope"
        Else
            LAB_Info.Text &= ": bench"
        End If
    End Sub

    ''' <summary>
    ''' Builds the new surface points of stage n. The wall point and the far end keep their X;
    ''' the far end moves out when the slope reaches beyond it.
    ''' </summary>
    Private Sub SetBenchSurface(ByVal n As Integer)
        Dim ST As ModMain.Stage = GetStage(n)
        Dim Z As Double = CDbl(TXT_Zwall.Text)
        Dim B As Double = 0
        If BenchType <> 0 Then B = CDbl(TXT_Bench.Text)
        Dim H As Double = CDbl(TXT_H.Text)
        Dim L As Double = Math.Abs(H) / Math.Tan(CDbl(TXT_Angle.Text) * Math.PI / 180)
        Dim Xwall, Xfar As Double
        Dim P As New List(Of ModMain.Dpoint)
        If IsLeft Then
            Xwall = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X
            Xfar = Math.Min(ST.SurfaceL(0).X, Xwall - B - L)
            AddPoint(P, Xfar, Z + H)
            AddPoint(P, Xwall - B - L, Z + H)
            AddPoint(P, Xwall - B, Z)
            AddPoint(P, Xwall, Z)
        Else
            Xwall = ST.SurfaceR(0).X
            Xfar = Math.Max(ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X, Xwall + B + L)
            AddPoint(P, Xwall, Z)
            AddPoint(P, Xwall + B, Z)
            AddPoint(P, Xwall + B + L, Z + H)
            AddPoint(P, Xfar, Z + H)
        End If
        If nW1 = 1 Then
            If IsLeft Then DesignSections(nSectionCur).StagesR(n).SurfaceL = P.ToArray() Else DesignSections(nSectionCur).StagesR(n).SurfaceR = P.ToArray()
        Else
            If IsLeft Then
                DesignSections(nSectionCur).Stages(n).SurfaceL = P.ToArray()
            Else
                DesignSections(nSectionCur).Stages(n).SurfaceR = P.ToArray()
                ' With a right wall the right surface of the first wall is the left surface of the
                ' second, as SetLevelSurface keeps it.
                If DesignSections(nSectionCur).UseRightWall And DesignSections(nSectionCur).MyWall.GetUpperBound(0) > 0 Then
                    DesignSections(nSectionCur).StagesR(n).SurfaceL = P.ToArray()
                End If
            End If
        End If
    End Sub

    ''' <summary>Adds a point unless it repeats the previous one (zero bench width or height).</summary>
    Private Sub AddPoint(ByRef P As List(Of ModMain.Dpoint), ByVal X As Double, ByVal Y As Double)
        If P.Count > 0 Then
            If P(P.Count - 1).X = X And P(P.Count - 1).Y = Y Then Exit Sub
        End If
        Dim D As ModMain.Dpoint
        D.X = X
        D.Y = Y
        P.Add(D)
    End Sub

    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
    End Sub

    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ValidateNumber(sender)
        If CDbl(sender.Text) < 0 Then Throw New Exception("Enter a positive value")
    End Sub

    Private Sub ValidateAngle(ByVal sender As Object)
        ValidateNumber(sender)
        Dim A As Double = CDbl(sender.Text)
        If A <= 0 Or A >= 90 Then Throw New Exception("Enter an angle between 0 and 90 degrees")
    End Sub

    Private Sub ValidateStage(ByVal sender As Object)
        ValidateNumber(sender)
        Dim N As Integer = CInt(sender.Text)
        Dim Nmax As Integer = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        If N < 0 Or N > Nmax Then Throw New Exception("Enter a stage between 0 and " & Nmax)
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Zwall.Validated, TXT_Bench.Validated, TXT_H.Validated, TXT_Angle.Validated, TXT_Pr1.Validated, TXT_Pr2.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Zwall.Validating, TXT_H.Validating
        Try
            ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Bench_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Bench.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Angle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Angle.Validating
        Try
            ValidateAngle(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pr1.Validating, TXT_Pr2.Validating
        Try
            ValidateStage(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim Failed As System.Windows.Forms.TextBox = Nothing
        Try
            Failed = TXT_Zwall : ValidateNumber(TXT_Zwall)
            Failed = TXT_Bench : If BenchType <> 0 Then ValidatePositiveNumber(TXT_Bench)
            Failed = TXT_H : ValidateNumber(TXT_H)
            Failed = TXT_Angle : ValidateAngle(TXT_Angle)
            If RB_FromTo.Checked Then
                Failed = TXT_Pr1 : ValidateStage(TXT_Pr1)
                Failed = TXT_Pr2 : ValidateStage(TXT_Pr2)
                If CInt(TXT_Pr2.Text) < CInt(TXT_Pr1.Text) Then Throw New Exception("The last stage must not come before the first")
            End If
        Catch ex As Exception
            ErrorProvider1.SetError(Failed, ex.Message)
            Exit Sub
        End Try
        GetValues = True
        ' Setting DialogResult and hiding end ShowDialog, and control returns to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub RB_FromTo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_FromTo.CheckedChanged
        TXT_Pr1.Enabled = RB_FromTo.Checked
        TXT_Pr2.Enabled = RB_FromTo.Checked
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
