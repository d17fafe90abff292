' Lets the user edit a pressure profile (pairs of elevation and pressure) for one wall of a design
' section and copy it to one or more stages. The working constructor resolves the parent section
' and fills a grid-bound table from the current stage's stored profile: the left wall reads
' Stages, the right wall reads StagesR. It then shows itself modally. The OK button decides
' through GetValues whether anything is written. After the dialog returns, GetCalcData reads the
' grid back, sorts it and stores it in the chosen stage range, and then ExamineAllLinks runs.
Imports NORNETO.MOD_DesignSections
Imports NORNETO.ModMain

Public Class FRM_CustomPressures

    ''' <summary>
    ''' Two Double columns bound to DGR: elevation in column 0 and pressure in column 1, each
    ''' defaulting to 0.
    ''' </summary>
    Private SLDATA As New DataTable
    ''' <summary>
    ''' Set only by the OK handler; it stays False on Cancel, so the stored profiles are left
    ''' untouched.
    ''' </summary>
    Private GetValues As Boolean = False
    Private MyCellX As Integer
    Private MyCellY As Integer
    ''' <summary>
    ''' Stage whose profile is loaded into the grid and which "this stage" targets.
    ''' </summary>
    Private MyN1 As Integer
    ''' <summary>
    ''' Upper bound of Stages; it is the default To value and the top of the "all stages" range.
    ''' </summary>
    Private nST As Integer
    Private nSectionCur As Integer
    ''' <summary>
    ''' 0 for the left wall, 1 for the right wall; it picks Stages or StagesR and the window title.
    ''' </summary>
    Private MyNw As Integer
    ''' <summary>
    ''' Builds the controls and registers them in the XML document for localization, without loading
    ''' data or showing the form.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        MyBase.New()
        InitializeComponent()
        ' ========================= begin language stuff
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
        ' ========================= end language stuff
    End Sub
    Public Sub New(ByRef n1 As Integer, ByVal nSectionCur1 As Integer, ByVal nW As Integer)
        MyBase.New()
        InitializeComponent()
        ' ========================= begin language stuff
        InitFormLocale()
        nSectionCur = nSectionCur1
        ' Every later read and write goes to the parent section, not to the index passed in.
        nSectionCur = GetMyDSparent(DesignSections, nSectionCur)
        ' ========================= end language stuff
        Try
            MyN1 = n1
            nST = DesignSections(nSectionCur).Stages.GetUpperBound(0)
            TXT_Pr2.Text = nST
            ' From defaults to 1 when nST exceeds 1, otherwise to 0.
            If nST > 1 Then
                TXT_Pr1.Text = 1
            Else
                TXT_Pr1.Text = 0
            End If

            MyNw = nW
            ' MyN1 must already be set, because InitializeSLDATA reads it.
            InitializeSLDATA(nW)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR")
        End Try
        If MyNw = 0 Then
            Me.Text = "Custom pressures left wall"
        ElseIf MyNw = 1 Then
            Me.Text = "Custom pressures right wall"
        End If
        ' Blocks until OK or Cancel hides the form; the write-back below runs only after that.
        Me.ShowDialog()
        If GetValues = True Then
            Try
                Call GetCalcData(MyN1)
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR")
            End Try
            ExamineAllLinks(nSectionCur, DesignSections)
        End If
    End Sub
    ''' <summary>
    ''' Creates the table columns with unit-labelled names, then loads the stored profile of stage
    ''' MyN1 for wall nW into the table.
    ''' </summary>
    Private Sub InitializeSLDATA(ByVal nW As Integer)

        SLDATA.BeginLoadData()
        Dim cY As New DataColumn, cP As New DataColumn, nr As Integer
        Dim j As Integer

        cY.ColumnName = "Elev. (" & GeneralInfo.UnitL & ")"
        cP.ColumnName = "Pressure (" & GeneralInfo.UnitS & ")"

        cY.DataType = System.Type.GetType("System.Double", True)
        cP.DataType = System.Type.GetType("System.Double", True)

        cY.DefaultValue = 0
        cP.DefaultValue = 0

        SLDATA.Columns.Add(cY)
        SLDATA.Columns.Add(cP)

        DGR.DataSource = SLDATA

        If nW = 0 Then
            Try
                nr = DesignSections(nSectionCur).Stages(MyN1).DR_PRESS.Y.GetUpperBound(0)
                ' An empty array has upper bound -1, so a two-point profile is seeded at the wall
                ' top and the top minus L, with pressures left at 0. For example, Top 10 and L 12
                ' give elevations 10 and -2.
                If nr < 0 Then
                    ReDim DesignSections(nSectionCur).Stages(MyN1).DR_PRESS.Y(1)
                    ReDim DesignSections(nSectionCur).Stages(MyN1).DR_PRESS.P(1)
                    DesignSections(nSectionCur).Stages(MyN1).DR_PRESS.Y(0) = DesignSections(nSectionCur).MyWall(0).Top
                    DesignSections(nSectionCur).Stages(MyN1).DR_PRESS.Y(1) = DesignSections(nSectionCur).MyWall(0).Top - DesignSections(nSectionCur).MyWall(0).L
                End If
            Catch ex As Exception
            End Try
            Try
                Dim nrr As Integer = DesignSections(nSectionCur).Stages(MyN1).DR_PRESS.Y.GetUpperBound(0)
                ' Adds one row per stored point; any exception ends the copy quietly and keeps the
                ' rows already added.
                For j = 0 To nrr
                    AddSLtableRow(DesignSections(nSectionCur).Stages(MyN1).DR_PRESS.Y(j), DesignSections(nSectionCur).Stages(MyN1).DR_PRESS.P(j))
                Next j
            Catch ex As Exception
            End Try
        ElseIf nW = 1 Then
            Try
                nr = DesignSections(nSectionCur).StagesR(MyN1).DR_PRESS.Y.GetUpperBound(0)
                If nr < 0 Then
                    ReDim DesignSections(nSectionCur).StagesR(MyN1).DR_PRESS.Y(1)
                    ReDim DesignSections(nSectionCur).StagesR(MyN1).DR_PRESS.P(1)
                    DesignSections(nSectionCur).StagesR(MyN1).DR_PRESS.Y(0) = DesignSections(nSectionCur).MyWall(nW).Top
                    DesignSections(nSectionCur).StagesR(MyN1).DR_PRESS.Y(1) = DesignSections(nSectionCur).MyWall(nW).Top - DesignSections(nSectionCur).MyWall(nW).L
                End If
            Catch ex As Exception
            End Try
            Try
                Dim nrr As Integer = DesignSections(nSectionCur).StagesR(MyN1).DR_PRESS.Y.GetUpperBound(0)
                For j = 0 To nrr
                    AddSLtableRow(DesignSections(nSectionCur).StagesR(MyN1).DR_PRESS.Y(j), DesignSections(nSectionCur).StagesR(MyN1).DR_PRESS.P(j))
                Next j
            Catch ex As Exception
            End Try
        End If
        SLDATA.EndLoadData()
        DGR.Select(0)
        MyCellX = 0
        MyCellY = 0
    End Sub
    Private Sub AddSLtableRow(ByVal Y As Double, ByVal P As Double)
        Dim SLROW As DataRow
        SLROW = SLDATA.NewRow
        Try
        Catch ex As Exception
        End Try
        SLROW.Item(0) = Y
        SLROW.Item(1) = P
        SLDATA.Rows.Add(SLROW)
        ' Marks each loaded row as unchanged in the table.
        SLDATA.AcceptChanges()

    End Sub
    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim i, iAnsw As Integer
        Dim message As String
        If IsCalculated = True Then
            message = "This action will reset calculated results." & vbCrLf
            message = message & "Do you want to proceed?"
            Call Beep()
            iAnsw = MsgBox(message, MsgBoxStyle.OkCancel, "DEEP WARNING")
            ' 1 is the OK result of the message box; it clears the global flag and the flag on
            ' each stage before allowing the write.
            If iAnsw = 1 Then
                IsCalculated = False
                For i = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                    DesignSections(nSectionCur).Stages(i).IsCalculated = False
                Next i
                GetValues = True
            Else
                GetValues = False
            End If
        Else
            GetValues = True
        End If

        ' The bitmaps are refreshed and the dialog closes with OK even when the reset was
        ' declined; in that case GetValues is False, so no data is stored.
        UpdateBitmapsNow(DesignSections, False, nSectionCur)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Throws with a user-facing message for empty, non-numeric or negative text; the Validating
    ''' handlers catch it and show it.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        Dim ValS As String
        Dim ValD As Double
        If sender.Text.Length = 0 Then Throw New Exception( _
        "This is a required field")
        ValS = sender.Text
        Dim IsNum As Boolean = IsNumeric(ValS)
        If (IsNum = False) Then Throw New Exception("Enter a numeric value")
        If IsNum = True Then
            ' The sign test uses the unrounded value, and zero is accepted.
            ValD = sender.Text
            If ValD < 0 Then Throw New Exception("Enter a positive value")
        End If
    End Sub

    ''' <summary>
    ''' Turns empty text into "0" and throws only for non-numeric text.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        Dim ValS As String
        If sender.Text.Length = 0 Then
            sender.text = "0"
        Else
            ValS = sender.Text
            Dim IsNum As Boolean = IsNumeric(ValS)
            If (IsNum = False) Then Throw New Exception("Enter a numeric value")
        End If
    End Sub
    Private Sub TXT_Pr1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Pr1.Validated
        Me.ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Pr1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pr1.Validating
        Try
            ValidatePositiveNumber(sender)
            ' Assigning the text to an Integer rounds it, so "2.6" becomes 3; writing it back
            ' makes the box show the whole stage number.
            Dim v As Integer = sender.Text
            sender.text = v
            Dim s As String
            Dim Stm As Integer = TXT_Pr2.Text
            ' The upper limit is the smaller of the To box and Nstages, so From cannot exceed To.
            Stm = System.Math.Min(Stm, DesignSections(nSectionCur).Nstages)
            Dim Stmin As Integer = 0
            ' With To at 5 and Nstages at 8, entering 6 gives "Enter a stage between 0 and 5".
            If v < Stmin Or v > Stm Then
                s = "Enter a stage between " & Stmin & " and " & Stm
                Throw New Exception(s)
            End If
        Catch ex As Exception
            ' Cancelling keeps focus in the box until the value is valid; the Validated handler
            ' clears the error icon afterwards.
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Pr2.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Pr2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pr2.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim v As Integer = sender.Text
            sender.text = v
            Dim s As String
            ' To must lie between From (never below 0) and Nstages.
            Dim Stm As Integer = DesignSections(nSectionCur).Nstages
            Dim Stmin As Integer = TXT_Pr1.Text
            Stmin = System.Math.Max(0, Stmin)
            If v < Stmin Or v > Stm Then
                s = "Enter a stage between " & Stmin & " and " & Stm
                Throw New Exception(s)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub GetCalcData(ByVal MyN As Integer)
        Dim yy() As Double, Pp() As Double
        Dim i As Integer, s As String, j As Integer
        Dim y0 As Double, P0 As Double
        Dim m As Integer = -1
        Dim nFilled As Integer = -1
        Dim Sti, Stm As Integer
        ' If no option is checked, Sti and Stm keep their default of 0, so only stage 0 is
        ' written.
        If RB_PrestALL.Checked = True Then
            Sti = 0
            Stm = nST
        End If
        If RB_PrestThisStage.Checked = True Then
            Sti = MyN
            Stm = MyN
        End If
        If RB_PrestFromTo.Checked = True Then
            Sti = TXT_Pr1.Text
            Stm = TXT_Pr2.Text
        End If

        m = SLDATA.Rows.Count - 1

        'get only filled rows
        For i = 0 To m
            Try
                ' Reading the cells into a String throws when one cannot be converted, so only
                ' readable rows are counted, and only those rows are copied below.
                s = DGR.Item(i, 0)
                s = DGR.Item(i, 1)
                nFilled = nFilled + 1
            Catch
            End Try
        Next i
        ' nFilled ends as the upper index of the readable rows, so three readable rows give m = 2.
        m = nFilled
        'inspired by bubble sort

        If m = -1 Then
            ReDim yy(1)
            ReDim Pp(1)
            m = 1
            yy(0) = DesignSections(nSectionCur).MyWall(MyNw).Top
            yy(1) = DesignSections(nSectionCur).MyWall(MyNw).Top - DesignSections(nSectionCur).MyWall(MyNw).L
        Else
            ReDim yy(m)
            ReDim Pp(m)

            ' k advances only on readable rows, so yy and Pp are filled without gaps.
            Dim k As Integer = 0
            For i = 0 To SLDATA.Rows.Count - 1
                Try
                    s = DGR.Item(i, 0)
                    s = DGR.Item(i, 1)
                    yy(k) = DGR.Item(i, 0)
                    Pp(k) = DGR.Item(i, 1)
                    k = k + 1
                Catch
                End Try
            Next i
            ' Sorts by falling elevation and swaps each pressure with its elevation. For example,
            ' elevations 2, 5, 3 become 5, 2, 3 and then 5, 3, 2.
            For i = 0 To m - 1
                For j = i + 1 To m
                    If yy(i) < yy(j) Then
                        y0 = yy(i)
                        P0 = Pp(i)
                        yy(i) = yy(j)
                        Pp(i) = Pp(j)
                        yy(j) = y0
                        Pp(j) = P0
                    End If
                Next j
            Next i
        End If
        If MyNw = 0 Then
            For i = Sti To Stm
                ' Resizes each stage's arrays to m+1 elements; every element is then overwritten,
                ' so each stage gets its own copy of the sorted values.
                ReDim Preserve DesignSections(nSectionCur).Stages(i).DR_PRESS.Y(m)
                ReDim Preserve DesignSections(nSectionCur).Stages(i).DR_PRESS.P(m)
                For j = 0 To m
                    DesignSections(nSectionCur).Stages(i).DR_PRESS.Y(j) = yy(j)
                    DesignSections(nSectionCur).Stages(i).DR_PRESS.P(j) = Pp(j)
                Next j
            Next i
        ElseIf MyNw = 1 Then
            For i = Sti To Stm
                ReDim Preserve DesignSections(nSectionCur).StagesR(i).DR_PRESS.Y(m)
                ReDim Preserve DesignSections(nSectionCur).StagesR(i).DR_PRESS.P(m)
                For j = 0 To m
                    DesignSections(nSectionCur).StagesR(i).DR_PRESS.Y(j) = yy(j)
                    DesignSections(nSectionCur).StagesR(i).DR_PRESS.P(j) = Pp(j)
                Next j
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Applies the localized texts to this form's controls.
    ''' </summary>
    Private Sub InitFormLocale()
        ' ========================= begin language stuff
        MOD_Localization.InitFormLocale(Me)
        ' ========================= end language stuff
    End Sub
End Class
