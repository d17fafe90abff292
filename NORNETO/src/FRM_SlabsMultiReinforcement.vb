Public Class FRM_SlabsMultiReinforcement

    Private SL As Slab
    Private GetVals As Boolean = False 'assume that the data in the dgv are changed and not verified
    Private OptionIsCircularB As Boolean = False 'the seciton is not circular


#Region "FORM INITIALIZATION"
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef Node As Xml.XmlElement)
        'This form read the localization data
        InitializeComponent()
        InitFormLocale()
        ' This overload only builds the form and records its controls into the given XML node. It
        ' never shows the dialog and leaves SL unset.
        AddControlFormToXml(Me, xDoc, Node)
    End Sub

    Public Sub New(ByRef MySLB As Object, ByRef OptionIncludeBottomB As Boolean)
        'HERE THE BOTTOM IS CONSIDERED
        Dim MyDS As Integer = nDesignSection
        ' The bar sizes offered in both combo columns follow the size standard of the section
        ' returned by GetMyDSparent. If loading fails, the error is swallowed and the combos keep
        ' their designer contents.
        MyDS = GetMyDSparent(DesignSections, MyDS)
        InitializeComponent()
        InitFormLocale()
        'copy the Slab to work
        CopySlab(MySLB, SL)
        'filll the type of reinforcemnet in the Cbox
        Try
            UploadARebarCBX(COL_RTOP, Rebars, DesignSections(MyDS).SizeStandard)
            UploadARebarCBX(COL_RBOT, Rebars, DesignSections(MyDS).SizeStandard)
        Catch ex As Exception
        End Try

        'Case of circular Section
        If OptionIncludeBottomB = False Then
            GroupBox3.Visible = False
            ' Without a bottom side the bottom grid is hidden and the sketch is drawn as a
            ' circular section.
            OptionIsCircularB = True
        End If
        UpdateDGV(SL)
        Invalidate()
        ' ShowDialog blocks until OK or Cancel hides the form. Only then is GetVals checked and
        ' the form disposed.
        Me.ShowDialog()
        ' Results are written back to MySLB, and the links of the design section are re-examined,
        ' only when OK was pressed.
        If GetVals = True Then
            'get the number of layers
            Dim nRT As Integer = SL.NRtop.GetUpperBound(0)
            Dim nRB As Integer = SL.NRbot.GetUpperBound(0)
            SL.nLtop = nRT
            SL.nLbot = nRB
            If (nRB > 0) Or (nRT > 0) Then 'this means the slab use multiple layers of reinforcement
                SL.UseMultipleLayers = True
            Else
                SL.UseMultipleLayers = False
            End If
            'copy the Slab to work
            CopySlab(SL, MySLB)
            'Examine all links of the design cross section
            ExamineAllLinks(MyDS, DesignSections)
        End If
        MyBase.Dispose()
    End Sub
    Private Sub UpdateDGV(ByRef S As Slab)
        Dim k As Integer
        Dim kmax As Integer
        ' Row k of each grid is layer k of the slab. The bounds come from S but the values are
        ' read from SL; the constructor passes SL, so both are the same object.
        kmax = S.AsTop.GetUpperBound(0)
        For k = 0 To kmax
            DGV_TOP.Rows.Add()
            DGV_TOP.Item(0, k).Value = SL.Ctop(k).ToString
            DGV_TOP.Item(1, k).Value = SL.RTop(k).Name
            DGV_TOP.Item(2, k).Value = SL.NRtop(k).ToString
            DGV_TOP.Item(3, k).Value = SL.AsTop(k).ToString
        Next
        kmax = S.AsBot.GetUpperBound(0)
        For k = 0 To kmax
            DGV_BOT.Rows.Add()
            DGV_BOT.Item(0, k).Value = SL.Cbot(k).ToString
            DGV_BOT.Item(1, k).Value = SL.RBot(k).Name
            DGV_BOT.Item(2, k).Value = SL.NRbot(k).ToString
            DGV_BOT.Item(3, k).Value = SL.AsBot(k).ToString
        Next
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles BTNOk.Click
        ' GetVals is set only here. Cancel and closing the window leave it False.
        GetVals = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub


#End Region

#Region "MULTI REINFORCEMENT"

    'ReinforcemetsDGV Sub TOP reinforcement Used also for BOT
    Private Sub DGV_MultiR_CellValidating(ByVal sender As Object,
     ByVal e As DataGridViewCellValidatingEventArgs) Handles DGV_TOP.CellValidating, DGV_BOT.CellValidating
    End Sub

    Private Sub DGV_MultiR_CellValidated(ByVal sender As Object,
            ByVal e As DataGridViewCellEventArgs) Handles DGV_TOP.CellValidated
        'the routine deviecl wich DGV is active
        'get the row and column valid of the validating ell
        Dim R As Integer = e.RowIndex
        Dim C As Integer = e.ColumnIndex
        ' A negative index is ignored, since it does not address a layer cell.
        If (C < 0 Or R < 0) Then Exit Sub 'this happen after deleting the row
        'get the value
        Dim Value As String
        Try
            Value = DGV_TOP.Item(C, R).Value()
        Catch ex As Exception

        End Try
        'Validate the cell
        Try
            Dim VN As Double
            Select Case C
                Case 0 'the c distance
                    ValidatePositiveNumber(Value)
                    'assign the value
                    SL.Ctop(R) = Value
                Case 1 'the rebar typology
                    'need to get form the cbox
                    SL.RTop(R) = RebarFrom(Rebars, Value)
                    ' The layer area is the single-bar area Ast times the bar count, rounded to 3
                    ' decimals. For example, 1.131 × 4 = 4.524. A hand-typed area in column 3
                    ' lasts only until the bar type or count changes again.
                    SL.AsTop(R) = Math.Round(SL.RTop(R).Ast * SL.NRtop(R), 3)
                    DGV_TOP.Item(3, R).Value = SL.AsTop(R) 'update the cell for As(Calculated)
                Case 2 'the number of rebars
                    VN = Value
                    ' A negative count is set to 0 in both the slab and the grid cell.
                    If VN < 0 Then
                        VN = 0
                        DGV_TOP.Item(2, R).Value = 0
                    End If
                    SL.NRtop(R) = VN
                    SL.AsTop(R) = Math.Round(SL.RTop(R).Ast * SL.NRtop(R), 3)
                    DGV_TOP.Item(3, R).Value = SL.AsTop(R) 'update the cell for As(Calculated)
                Case 3 'the area of one bar or ass
                    ValidateNumber(Value)
                    VN = Value
                    If VN < 0 Then
                        VN = 0
                        SL.AsTop(R) = VN
                        DGV_TOP.Item(3, R).Value = 0
                    End If
                    SL.AsTop(R) = VN
            End Select
            Me.Invalidate()
        Catch ex As Exception
            ' A row already removed from the slab (while deleting a layer) is left as before.
            If R <= SL.Ctop.GetUpperBound(0) Then
                MsgBox(ex.Message)
                Select Case C
                    Case 0
                        DGV_TOP.Item(0, R).Value = SL.Ctop(R).ToString
                    Case 2
                        DGV_TOP.Item(2, R).Value = SL.NRtop(R).ToString
                    Case 3
                        DGV_TOP.Item(3, R).Value = SL.AsTop(R).ToString
                End Select
            End If
        End Try
    End Sub
    Private Sub DGR_DataError(ByVal sender As Object, e As DataGridViewDataErrorEventArgs) Handles DGV_TOP.DataError, DGV_BOT.DataError
    End Sub
    Private Sub DGR_MultiR_Validated(sender As Object, e As EventArgs) Handles DGV_TOP.Validated, DGV_BOT.Validated
    End Sub

    Private Sub DGV_MultiR_BOT(sender As Object, e As DataGridViewCellEventArgs) Handles DGV_BOT.CellValidated
        'the routine deviecl wich DGV is active
        'get the row and column valid of the validating ell
        Dim R As Integer = e.RowIndex
        Dim C As Integer = e.ColumnIndex
        If (C < 0 Or R < 0) Then Exit Sub 'this happen after deleting the row
        'get the value
        Dim Value As String
        Try
            Value = DGV_BOT.Item(C, R).Value()
        Catch ex As Exception

        End Try
        'Validate the cell
        Try
            Dim VN As Double
            Select Case C
                Case 0 'the c distance
                    ValidatePositiveNumber(Value)
                    'assign the value
                    SL.Cbot(R) = Value
                Case 1 'the rebar typology
                    'need to get form the cbox
                    SL.RBot(R) = RebarFrom(Rebars, Value)
                    SL.AsBot(R) = Math.Round(SL.RBot(R).Ast * SL.NRbot(R), 3)
                    DGV_BOT.Item(3, R).Value = SL.AsBot(R) 'update the cell for As(Calculated)
                Case 2 'the number of rebars
                    VN = Value
                    If VN < 0 Then
                        VN = 0
                        DGV_BOT.Item(2, R).Value = 0
                    End If
                    SL.NRbot(R) = VN
                    SL.AsBot(R) = Math.Round(SL.RBot(R).Ast * SL.NRbot(R), 3)
                    DGV_BOT.Item(3, R).Value = SL.AsBot(R) 'update the cell for As(Calculated)
                Case 3 'the area of one bar or ass
                    ValidateNumber(Value)
                    VN = Value
                    If VN < 0 Then
                        VN = 0
                        SL.AsBot(R) = VN
                        DGV_BOT.Item(3, R).Value = 0
                    End If
                    SL.AsBot(R) = VN
            End Select
            Me.Invalidate()
        Catch ex As Exception
            ' A row already removed from the slab (while deleting a layer) is left as before.
            If R <= SL.Cbot.GetUpperBound(0) Then
                MsgBox(ex.Message)
                Select Case C
                    Case 0
                        DGV_BOT.Item(0, R).Value = SL.Cbot(R).ToString
                    Case 2
                        DGV_BOT.Item(2, R).Value = SL.NRbot(R).ToString
                    Case 3
                        DGV_BOT.Item(3, R).Value = SL.AsBot(R).ToString
                End Select
            End If
        End Try
    End Sub

    Private Sub BTN_AddTop_Click(sender As Object, e As EventArgs) Handles BTN_AddTop.Click
        'click button to add a new row in TOP layer datagrid
        Dim kMax As Integer
        Dim k As Integer
        Try
            ' Grid rows and slab arrays have the same length, so the row count is the index of the
            ' layer being appended.
            kMax = DGV_TOP.Rows.Count()
            'create a new layer
            ReDim Preserve SL.NRtop(kMax)
            ReDim Preserve SL.AsTop(kMax)
            ReDim Preserve SL.Ctop(kMax)
            ReDim Preserve SL.RTop(kMax)
            'the new layer has the value of the last layer
            SL.NRtop(kMax) = SL.NRtop(kMax - 1)
            SL.AsTop(kMax) = SL.AsTop(kMax - 1)
            ' The new layer sits one step further in from the last one: its distance c grows by
            ' twice the bar diameter D of that layer. For example, c = 30 with D = 12 gives 54 for
            ' the new layer.
            SL.Ctop(kMax) = SL.Ctop(kMax - 1) + SL.RTop(kMax - 1).D * 2
            SL.RTop(kMax) = SL.RTop(kMax - 1)
            ' This value is one below the new upper bound. On OK, nLtop is recomputed from the
            ' NRtop bound anyway.
            SL.nLtop = kMax - 1
            'add the new row to the Dgv
            DGV_TOP.Rows.Add()
            k = kMax
            DGV_TOP.Item(0, k).Value = SL.Ctop(k).ToString
            DGV_TOP.Item(1, k).Value = SL.RTop(k).Name
            DGV_TOP.Item(2, k).Value = SL.NRtop(k).ToString
            DGV_TOP.Item(3, k).Value = SL.AsTop(k).ToString
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_DEL_TOP_Click(sender As Object, e As EventArgs) Handles BTN_DEL_TOP.Click
        'delete the selected row from DGV
        Dim kMax As Integer
        Dim k As Integer
        Dim CR As Integer
        CR = DGV_TOP.CurrentRow.Index
        Try
            kMax = DGV_TOP.Rows.Count() - 1
            ' kMax > 0 means the last remaining layer can never be deleted. This keeps at least
            ' one row, so the Add buttons always have a previous layer to copy from.
            If (kMax > 0 And CR >= 0) Then
                ' Rows after the deleted one are shifted down by one before the arrays shrink, so
                ' that the last entry is not cut off by ReDim Preserve. Arrays and grid rows then
                ' stay aligned index for index.
                For k = CR To kMax - 1
                    SL.NRtop(k) = SL.NRtop(k + 1)
                    SL.AsTop(k) = SL.AsTop(k + 1)
                    SL.Ctop(k) = SL.Ctop(k + 1)
                    SL.RTop(k) = SL.RTop(k + 1)
                Next
                SL.nLtop = kMax - 1
                ReDim Preserve SL.NRtop(kMax - 1)
                ReDim Preserve SL.AsTop(kMax - 1)
                ReDim Preserve SL.Ctop(kMax - 1)
                ReDim Preserve SL.RTop(kMax - 1)

                DGV_TOP.Rows.RemoveAt(CR)
            End If
            Me.Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_AddBot_Click(sender As Object, e As EventArgs) Handles BTN_Add_BOT.Click
        'click button to add a new row in BOT layer datagrid
        Dim kMax As Integer
        Dim k As Integer
        Try
            kMax = DGV_BOT.Rows.Count()
            'create a new layer
            ReDim Preserve SL.NRbot(kMax)
            ReDim Preserve SL.AsBot(kMax)
            ReDim Preserve SL.Cbot(kMax)
            ReDim Preserve SL.RBot(kMax)
            'the new layer has the value of the last layer
            SL.NRbot(kMax) = SL.NRbot(kMax - 1)
            SL.AsBot(kMax) = SL.AsBot(kMax - 1)
            SL.Cbot(kMax) = SL.Cbot(kMax - 1) + SL.RBot(kMax - 1).D * 2
            SL.RBot(kMax) = SL.RBot(kMax - 1)
            SL.nLbot = kMax - 1
            'add the new row to the Dgv
            DGV_BOT.Rows.Add()
            k = kMax
            DGV_BOT.Item(0, k).Value = SL.Cbot(k).ToString
            DGV_BOT.Item(1, k).Value = SL.RBot(k).Name
            DGV_BOT.Item(2, k).Value = SL.NRbot(k).ToString
            DGV_BOT.Item(3, k).Value = SL.AsBot(k).ToString
            Me.Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_DEL_BOT_Click(sender As Object, e As EventArgs) Handles BTN_Del_BOT.Click
        'delete the selected row from DGV
        Dim kMax As Integer
        Dim k As Integer
        Dim CR As Integer
        CR = DGV_BOT.CurrentRow.Index
        Try
            kMax = DGV_BOT.Rows.Count() - 1
            If (kMax > 0 And CR >= 0) Then
                For k = CR To kMax - 1
                    SL.NRbot(k) = SL.NRbot(k + 1)
                    SL.AsBot(k) = SL.AsBot(k + 1)
                    SL.Cbot(k) = SL.Cbot(k + 1)
                    SL.RBot(k) = SL.RBot(k + 1)
                Next
                SL.nLbot = kMax - 1
                ReDim Preserve SL.NRbot(kMax - 1)
                ReDim Preserve SL.AsBot(kMax - 1)
                ReDim Preserve SL.Cbot(kMax - 1)
                ReDim Preserve SL.RBot(kMax - 1)

                DGV_BOT.Rows.RemoveAt(CR)
            End If
            Me.Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    'draw the section with the content of slab SL (data not validated by the datagridview)
    Private Sub DrawSlabSectionTemp(ByRef S As Slab, OptionIsCircular As Boolean)
        Dim sx As Double 'scale for selection
        Dim iy As Integer
        Dim ix As Integer
        ' Drawing goes straight onto the picture box and is not kept. That is why Paint,
        ' Invalidated, Resize, Move, Load and focus changes all redraw it.
        Dim G As Graphics = PIC_Draw.CreateGraphics
        Dim GraphSet As GraphSetting
        Dim MyPen As Pen = New Pen(System.Drawing.Color.Black, 1)
        Dim PrI As ProjectInformation
        Dim MyFont As Font = New Font("Verdana", 7.0)
        Dim MyFont1 As Font = New Font("Verdana", 9.0)
        Dim MyFont2 As Font = New Font("Verdana", 11.0)
        Dim convL As Double = GeneralInfo.ConvDX
        Try

            With PrI
                .UnitSystem = GeneralInfo.UnitSystem
                ' The view window spans from -D to +D in both directions around the section
                ' centre, scaled by ConvDX.
                .Left = S.D * (-1) * convL
                .Right = S.D * (+1) * convL
                .Top = S.D * (+1) * convL
                .Bottom = S.D * (-1) * convL
            End With

            G.Clear(PIC_Draw.BackColor)
            Dim swx As Double
            Dim shy As Double
            swx = PIC_Draw.Width / (PrI.Right - PrI.Left)
            shy = PIC_Draw.Height / (PrI.Top - PrI.Bottom)
            ' The smaller of the two axis scales is kept so that the whole window fits. For
            ' example, a span of 0.6 in a 252 × 351 box gives 420 and 585, so 420 is used.
            If shy < swx Then swx = shy
            Plan_Scales(GraphSet, 0.0#, 0.0#, swx, PIC_Draw.Width, PIC_Draw.Height)

            sx = swx * GeneralInfo.ConvDX
            ix = Math.Abs(PrI.Left) * swx
            iy = PrI.Top * swx 'centey is 0
            If OptionIsCircular = True Then
                Draw_CIRCOLreinf(G, ix, iy, S, convL, swx, sx)
            Else
                Draw_SlabSection(G, S, 90.0#, ix, iy, sx, System.Drawing.Color.LightGray)
            End If
        Catch ex As Exception

        Finally
            MyFont2.Dispose()
            MyFont1.Dispose()
            MyFont.Dispose()
            MyPen.Dispose()
            G.Dispose()
        End Try
    End Sub
    'Used to draw out the section 

    Private Sub MyForm_Invalidate(sender As Object, e As EventArgs) Handles PIC_Draw.Invalidated, Me.Invalidated
        Try
            DrawSlabSectionTemp(SL, OptionIsCircularB)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub MyForm_Paint(sender As Object, e As PaintEventArgs) Handles PIC_Draw.Paint, Me.Paint
        Try
            DrawSlabSectionTemp(SL, OptionIsCircularB)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MyForm_Invalidate(sender As Object, e As InvalidateEventArgs) Handles PIC_Draw.Invalidated, Me.Invalidated
        DrawSlabSectionTemp(SL, OptionIsCircularB)
    End Sub

    Private Sub Form_Rezise(sender As Object, e As EventArgs) Handles Me.Resize,
        Me.Move, Me.Load, MyBase.Load
        Try
            DrawSlabSectionTemp(SL, OptionIsCircularB)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub GetMyFocus(Sender As Object, e As EventArgs) Handles Me.GotFocus, MyBase.GotFocus, MyBase.Shown
        Try
            Me.Invalidate()
            ' MyForm_Paint ignores its PaintEventArgs, so passing Nothing there only triggers a
            ' redraw.
            Me.InvokePaint(Me, Nothing)
        Catch ex As Exception

        End Try
        Me.Refresh()
    End Sub
    Public Sub Me_Focused(sender As Object, e As EventArgs) Handles Me.Enter
        'refresh the form
        Try
            Me.Invalidate()
        Catch ex As Exception
        End Try
    End Sub

#End Region

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
