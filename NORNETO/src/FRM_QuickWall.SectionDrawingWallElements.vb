' Lets the user edit a wall element's geometry, restraints, position option and per-stage section
' assignment, and keeps a preview of the wall drawn on PIC_Draw1. Load, resize, move, paint and
' invalidate events all redraw either Wtemp or WallSections(iSec), chosen by
' OptionEditWallElementB, so iSec, which entering a grid cell sets, decides what the preview
' shows. UpdateMyWallElementForm copies an element into the controls and the stage grid, and
' GetWallElement reads them back in the same layout. Grid column 1 holds labels of the form
' "index: name", and every handler maps a label back to a section by rebuilding that string for
' each index, so the format must stay identical everywhere.
Partial Public Class FRM_QuickWall
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the plan view of MyW scaled into PIC_Draw1. When CHK_UseRT is checked, it then draws
    ''' Rtemp over it, and because DrawRT_Wall clears the picture first, only the Rtemp drawing
    ''' remains.
    ''' </summary>
    Private Sub DrawWallSectionTemp(ByRef MyW As Wall)
        Dim g As Graphics
        Dim SC As New GraphSetting
        Dim hp As Pen
        Dim YscaleFind As Double
        Dim YH As Double
        Dim myH As Double
        Dim uh As Integer
        Dim uw As Integer

        g = Me.PIC_Draw1.CreateGraphics

        hp = New Pen(System.Drawing.Color.Black, 1)

        Dim MyPRJ As ProjectInformation


        Try
            ' Type 7 gets no plan drawing; only the optional Rtemp drawing below can appear.
            If MyW.WallType = 7 Then

            Else
                MyPRJ.UnitSystem = GeneralInfo.UnitSystem

                ' The viewport spans 3.5 widths horizontally, one W left of X and 2.5 W right of
                ' it, and 2.5 S vertically, centred on Y.
                MyPRJ.Left = -MyW.W * 1 + MyW.X
                MyPRJ.Right = MyW.W * 2.5 + MyW.X
                MyPRJ.Top = MyW.S * 1.25 + MyW.Y
                MyPRJ.Bottom = -MyW.S * 1.25 + MyW.Y

                ' Takes the smaller of the horizontal and vertical pixels-per-unit so the viewport
                ' fits both ways; e.g. W=2 and S=4 in a 700x500 picture give 700/7=100 and
                ' 500/10=50, so 50 is used.
                YscaleFind = Me.PIC_Draw1.Width / (MyPRJ.Right - MyPRJ.Left)
                YH = Me.PIC_Draw1.Height / (MyPRJ.Top - MyPRJ.Bottom)
                If (YH < YscaleFind) Then
                    YscaleFind = YH
                End If

                Plan_Scales(SC, MyW.X, MyW.Y, YscaleFind, Me.PIC_Draw1.Width, Me.PIC_Draw1.Height)
                myH = YscaleFind * GeneralInfo.ConvDX
                YH = Math.Abs(SC.Xmin + 0.5 * MyW.W)

                DrawPlan_WallALL(g, MyW, SC, YscaleFind, myH, 0, 0, Me.PIC_Draw1.BackColor, MyPRJ, 0, -MyW.W, MyW.X, MyW.Y, False, 0, 0, MyFontSmall)

            End If


            If Me.CHK_UseRT.Checked = True Then
                ' Leaves margins of 50 pixels in height and 40 in width around the Rtemp drawing.
                uh = Me.PIC_Draw1.Height - 50
                uw = Me.PIC_Draw1.Width - 40
                Call DrawRT_Wall(g, uh, uw)
            End If




        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Draws Rtemp autoscaled into a MyWidth by MyHeight area. Rtemp.x must have at least one
    ''' element, and Rtemp.y at least as many as Rtemp.x, because both arrays are read up to the
    ''' upper bound of x.
    ''' </summary>
    Private Sub DrawRT_Wall(ByRef g As Graphics, ByRef MyHeight As Integer, ByRef MyWidth As Integer)

        Dim SCd As New GraphSetting
        Dim i As Integer
        Dim Up As Integer
        Dim myhgt As Double = 60
        Dim mywdt As Double = 40
        Dim ScaleReport As Double


        Try
            ' evaluate min,max
            g.Clear(Me.PIC_Draw1.BackColor)
            ' Builds the bounding box of all points, seeded from the first point.
            Up = Rtemp.x.GetUpperBound(0)
            SCd.Xmin = Rtemp.x(0)                   'initialize limit
            SCd.Xmax = Rtemp.x(0)                   'initialize limit
            SCd.Ymin = Rtemp.y(0)                   'initialize limit
            SCd.Ymax = Rtemp.y(0)                   'initialize limit
            For i = 1 To Up
                SCd.Xmin = Math.Min(Rtemp.x(i), SCd.Xmin)        'minimum value
                SCd.Xmax = Math.Max(Rtemp.x(i), SCd.Xmax)        'maximum value
                SCd.Ymin = Math.Min(Rtemp.y(i), SCd.Ymin)        'minimum value
                SCd.Ymax = Math.Max(Rtemp.y(i), SCd.Ymax)        'maximum value
            Next i
            ' Only the X range gets 2 units of padding on each side; the Y range stays tight to
            ' the points.
            SCd.Xmin += -2.0#                        'minimum value
            SCd.Xmax += 2.0#                         'maximum value
            SCd.UseAutoScale = True
            SCd.ReverseY = True



            SetDrawingScales(SCd, MyWidth, MyHeight, myhgt, mywdt)
            ' Both axes share the smaller scale so the wall keeps its proportions; e.g. ScaleX 30
            ' and ScaleY 20 both become 20.
            ScaleReport = Math.Min(SCd.ScaleX, SCd.ScaleY)                      'to adjust anyway
            SCd.ScaleX = ScaleReport
            SCd.ScaleY = ScaleReport

            Call Draw_RetainingWall(g, SCd, myhgt, mywdt, Rtemp, Show_Reinforcement, GeneralInfo.UnitSystem, GeneralInfo, True, True)
            i = i

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Redraws on each invalidation of the form or the picture; OptionEditWallElementB chooses
    ''' between Wtemp and the section indexed by iSec.
    ''' </summary>
    Private Sub MyForm_Invalidate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Invalidated, PIC_Draw1.Invalidated

        Try
            If Me.OptionEditWallElementB = False Then
                DrawWallSectionTemp(Wtemp)
            Else
                DrawWallSectionTemp(WallSections(iSec))
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Uses the same selection rule as the invalidation handler, so painting and invalidation show
    ''' the same wall.
    ''' </summary>
    Private Sub MyForm_Paint(sender As Object, e As PaintEventArgs) Handles PIC_Draw1.Paint, Me.Paint

        Try
            If Me.OptionEditWallElementB = False Then
                DrawWallSectionTemp(Wtemp)
            Else
                DrawWallSectionTemp(WallSections(iSec))
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Load, Resize and Move also redraw, since drawing done through CreateGraphics is not kept by
    ''' the picture between repaints.
    ''' </summary>
    Private Sub Form_Rezise(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.Move, MyBase.Load

        Try

            If Me.OptionEditWallElementB = False Then
                DrawWallSectionTemp(Wtemp)
            Else
                DrawWallSectionTemp(WallSections(iSec))
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Forces an immediate repaint when the form gains focus or is first shown. The Refresh and the
    ''' second Invalidate sit outside the Try, so they run even if the paint call throws.
    ''' </summary>
    Private Sub GetMyFocus(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Me.GotFocus, Me.Shown
        Dim EventI As PaintEventArgs

        Try
            Me.Invalidate()
            Me.InvokePaint(Me, EventI)

        Catch ex As Exception

        End Try

        Me.Refresh()
        Me.Invalidate()


    End Sub

    Public Sub Me_Focused(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter

        Try
            Me.Invalidate()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub RibbonForm1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub MyForm_Invalidate(sender As Object, e As InvalidateEventArgs)

    End Sub
    ''' <summary>
    ''' Hands the localisation of this form's control texts to MOD_Localization.
    ''' </summary>
    Private Sub InitFormLocale()

        Call MOD_Localization.InitFormLocale(Me)

    End Sub

    ''' <summary>
    ''' Appends one "index: name" entry per section to COL_PROP. The index prefix keeps entries
    ''' distinct when two sections share a name, and it matches the label format the grid uses.
    ''' </summary>
    Private Sub UpdateWallSectionCOL()
        Dim i As Integer
        Dim Up As Integer

        Up = WallSections.GetUpperBound(0)
        For i = 0 To Up
            COL_PROP.Items.Add(CStr(i) + ": " + WallSections(i).Name)
        Next i

    End Sub

    ''' <summary>
    ''' Copies W1 into the form controls; the passive elevation controls are always hidden here.
    ''' </summary>
    Private Sub UpdateMyWallElementForm(ByVal W1 As WallElement)

        TXT_Name.Text = W1.Name
        TXT_Top.Text = CStr(W1.Top)
        TXT_Xwall.Text = CStr(W1.X)


        TXT_Bottom.Text = CStr(W1.Bottom)


        TXT_Bottom.Enabled = True

        CHK_IsSlave.Checked = W1.IsSlave

        CHK_BotROT.Checked = W1.FIX_ROT_bot
        CHK_TopROT.Checked = W1.FIX_ROT_top
        CHK_BotTR.Checked = W1.FIX_TR_bot
        CHK_TopTR.Checked = W1.FIX_TR_top


        TXT_Lwall.Text = CStr(W1.L)

        CHK_UsePassiveEL.Visible = False
        TXT_PassElev.Visible = False

        TXT_WE_X.Text = CStr(W1.X)
        TXT_WE_Xoff.Text = CStr(W1.Xoff)

        ' Only values from -1 to 3 select a radio button; any other value leaves the current
        ' selection as it is.
        Select Case W1.PositionOption
            Case -1
                RB_WE_POS_L.Checked = True
            Case 0
                RB_WE_POS_0.Checked = True
            Case 1
                RB_WE_POS_R.Checked = True
            Case 2
                RB_WE_POS_2.Checked = True
            Case 3
                RB_WE_POS_3.Checked = True

        End Select

        Call UpdateWallElementGrid(W1)

    End Sub

    ''' <summary>
    ''' Appends one grid row per stage, with the count taken from WE.IsActive, so the grid must be
    ''' empty beforehand for row i to be the row just added. Column 0 gets the stage flag, column 1
    ''' the section label, and column 2 the PAR_GEN_WALL_TH result rounded to 3 decimals.
    ''' </summary>
    Private Sub UpdateWallElementGrid(ByRef WE As WallElement)
        Dim i As Integer
        Dim Up As Integer
        Dim E As Double
        Dim MatName As String
        Dim err As String
        Dim EL As Double

        Up = WE.IsActive.GetUpperBound(0)
        For i = 0 To Up
            DGR.Rows.Add()
            DGR.Rows(i).HeaderCell.Value = "Stage " + CStr(i)
            DGR.Item(0, i).Value = WE.IsActive(i)
            DGR.Item(1, i).Value = CStr(WE.WallProperty(i)) + ": " + WallSections(WE.WallProperty(i)).Name

            Try
                ' This path passes WE.WallIndex for the material, while the cell handlers below
                ' pass 0.
                WINPARA_SetDefaultWallMaterial(WallSections(WE.WallProperty(i)), WE.WallIndex, MatName, E, Concrete, Steel)
                EL = PAR_GEN_WALL_TH(WallSections(WE.WallProperty(i)), E, GeneralInfo.UnitSystem, GeneralInfo, err, " ")
                DGR.Item(2, i).Value = System.Math.Round(EL, 3)
            Catch ex As Exception
                ' A failure while computing the value shows 0 rather than leaving the cell blank.
                DGR.Item(2, i).Value = 0
            End Try

        Next i

    End Sub

    ''' <summary>
    ''' Runs on every cell value change, but only a column 1 value that matches a section label
    ''' updates column 2. Writing column 2 raises this event again; its numeric text matches no
    ''' "index: name" label, so the loop falls through to 1001 and nothing more happens.
    ''' </summary>
    Private Sub DGR_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DGR.CellValueChanged
        Dim i As Integer
        Dim c As Integer
        Dim SS As String
        Dim EL As Double
        Dim MatName As String
        Dim err As String
        Dim Emod As Double
        Dim X As Integer


        c = e.ColumnIndex

        i = e.RowIndex



        Try


            SS = CStr(DGR.Item(c, e.RowIndex).Value)
            ' Searches by exact label, and the first matching index wins.
            For i = 0 To WallSections.GetUpperBound(0)

                If SS = CStr(i) + ": " + WallSections(i).Name Then
                    X = i
                    GoTo 1000
                End If

            Next i
            GoTo 1001
1000:       If c = 1 Then
                Try
                    WINPARA_SetDefaultWallMaterial(WallSections(X), 0, MatName, Emod, Concrete, Steel)
                    EL = PAR_GEN_WALL_TH(WallSections(X), Emod, GeneralInfo.UnitSystem, GeneralInfo, err, " ")
                    DGR.Item(2, e.RowIndex).Value = System.Math.Round(EL, 3)
                Catch ex As Exception
                    DGR.Item(2, e.RowIndex).Value = 0
                End Try

            End If
1001:
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Does the same recalculation as the value change handler, but driven by the current cell. For
    ''' type 6 sections the value comes from the first user beam's t instead.
    ''' </summary>
    Private Sub DGR_CurrentCellChanged(sender As Object, e As EventArgs) Handles DGR.CurrentCellChanged
        Dim i As Integer
        Dim c As Integer
        Dim SS As String
        Dim EL As Double
        Dim MatName As String
        Dim err As String
        Dim Emod As Double
        Dim X As Integer


        Try
            ' Mono raises this while the grid re-binds, with no current cell yet.
            c = DGR.CurrentCell.ColumnIndex
            i = DGR.CurrentCell.RowIndex

            SS = CStr(DGR.CurrentCell.Value)
            For i = 0 To WallSections.GetUpperBound(0)

                If SS = CStr(i) + ": " + WallSections(i).Name Then
                    X = i
                    GoTo 1000
                End If

            Next i
            GoTo 1001
1000:       If c = 1 Then
                Try
                    WINPARA_SetDefaultWallMaterial(WallSections(X), 0, MatName, Emod, Concrete, Steel)
                    EL = PAR_GEN_WALL_TH(WallSections(X), Emod, GeneralInfo.UnitSystem, GeneralInfo, err, " ")
                    ' This override follows the general computation; if UserBeams is empty, the
                    ' exception puts 0 in the cell.
                    If WallSections(X).WallType = 6 Then EL = WallSections(X).UserBeams(0).t
                    DGR.Item(2, DGR.CurrentCell.RowIndex).Value = System.Math.Round(EL, 3)
                Catch ex As Exception
                    DGR.Item(2, DGR.CurrentCell.RowIndex).Value = 0
                End Try

            End If
1001:
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Reads the controls back into W1. CDbl throws on text that is not a number, and nothing
    ''' catches it here, so the caller gets the exception after some fields are already assigned.
    ''' </summary>
    Private Sub GetWallElement(ByVal W1 As WallElement)

        W1.Name = TXT_Name.Text
        ' An empty name is stored as a single space.
        If W1.Name = "" Then W1.Name = " "

        W1.Top = CDbl(TXT_Top.Text)
        W1.X = CDbl(TXT_Xwall.Text)

        W1.Bottom = CDbl(TXT_Bottom.Text)

        W1.FIX_ROT_bot = CHK_BotROT.Checked
        W1.FIX_ROT_top = CHK_TopROT.Checked
        W1.FIX_TR_bot = CHK_BotTR.Checked
        W1.FIX_TR_top = CHK_TopTR.Checked

        W1.IsSlave = CHK_IsSlave.Checked


        ' L is derived rather than read from TXT_Lwall; e.g. Top 0 and Bottom -8 give L = 8.
        W1.L = W1.Top - W1.Bottom

        ' Overwrites the X read from TXT_Xwall above, so the stored X is the one in TXT_WE_X.
        W1.X = CDbl(TXT_WE_X.Text)
        W1.Xoff = CDbl(TXT_WE_Xoff.Text)

        ' If no radio button is checked, PositionOption keeps its previous value.
        If RB_WE_POS_L.Checked = True Then W1.PositionOption = -1
        If RB_WE_POS_0.Checked = True Then W1.PositionOption = 0
        If RB_WE_POS_R.Checked = True Then W1.PositionOption = 1
        If RB_WE_POS_2.Checked = True Then W1.PositionOption = 2
        If RB_WE_POS_3.Checked = True Then W1.PositionOption = 3


        Call GetWallElementGrid(W1)

    End Sub
    ''' <summary>
    ''' Expects the grid to have at least as many rows as WE.IsActive has stages.
    ''' </summary>
    Private Sub GetWallElementGrid(ByRef WE As WallElement)
        Dim i As Integer
        Dim Up As Integer
        Dim c As Integer
        Dim Upc As Integer

        Up = WE.IsActive.GetUpperBound(0)
        For i = 0 To Up

            ' A column 0 value equal to 0 clears the stage flag; any other value sets it.
            If DGR.Item(0, i).Value = 0 Then
                WE.IsActive(i) = False
            Else
                WE.IsActive(i) = True
            End If

            Upc = WallSections.GetUpperBound(0)
            For c = 0 To Upc
                ' A label that matches no section leaves WallProperty(i) unchanged.
                If DGR.Item(1, i).Value = CStr(c) + ": " + WallSections(c).Name Then
                    WE.WallProperty(i) = c
                    Exit For
                End If
            Next c

        Next i

    End Sub

    ''' <summary>
    ''' On entering any cell, makes that row's section current: the number before the colon in
    ''' column 1 becomes iSec, e.g. "3: name" gives 3. It is clamped to the last section index, so 3
    ''' becomes 1 when only two sections exist.
    ''' </summary>
    Private Sub DGR_CellMove(sender As Object, e As DataGridViewCellEventArgs) Handles DGR.CellEnter
        Dim i As Integer
        Dim SS As String
        Dim sI As Integer
        Dim EL As Double
        Dim MatName As String
        Dim err As String
        Dim Emod As Double

        i = e.RowIndex


        Try
            SS = CStr(DGR.Item(1, i).Value)
            ' A label with no colon makes IndexOf return -1 and Substring throw, so iSec is left
            ' unchanged.
            sI = SS.IndexOf(":", 0)
            SS = SS.Substring(0, sI)
            iSec = CInt(SS)
            iSec = Math.Min(iSec, WallSections.GetUpperBound(0))
            Call RB_WallType_CheckedChanged(WallSections(iSec))

            Try
                WINPARA_SetDefaultWallMaterial(WallSections(iSec), 0, MatName, Emod, Concrete, Steel)
                EL = PAR_GEN_WALL_TH(WallSections(iSec), Emod, GeneralInfo.UnitSystem, GeneralInfo, err, " ")
                If WallSections(iSec).WallType = 6 Then EL = WallSections(iSec).UserBeams(0).t
                DGR.Item(2, i).Value = System.Math.Round(EL, 3)
            Catch ex As Exception
                DGR.Item(2, i).Value = 0
            End Try

            Dim g As Graphics
            g = PIC_Draw1.CreateGraphics
            ' Clears the picture and invalidates the form, which runs MyForm_Invalidate and
            ' redraws the newly selected section when OptionEditWallElementB is set.
            g.Clear(Me.PIC_Draw1.BackColor)
            Me.Invalidate()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The offset box can be edited only for position option 2.
    ''' </summary>
    Private Sub RB_WE_POS_2_CheckedChanged(sender As Object, e As EventArgs) Handles RB_WE_POS_2.CheckedChanged
        TXT_WE_Xoff.Enabled = RB_WE_POS_2.Checked
    End Sub

    ''' <summary>
    ''' The X box can be edited only for position option 3.
    ''' </summary>
    Private Sub RB_WE_POS_3_CheckedChanged(sender As Object, e As EventArgs) Handles RB_WE_POS_3.CheckedChanged
        TXT_WE_X.Enabled = RB_WE_POS_3.Checked
    End Sub
    ''' <summary>
    ''' Copies the selected row's section label and column 2 value to every other row, leaving the
    ''' stage flags in column 0 untouched. Each copied label raises the value change handler, which
    ''' recomputes column 2 for that row.
    ''' </summary>
    Private Sub BTN_ApplyForAllStages_Click(sender As Object, e As EventArgs) Handles BTN_ApplyForAllStages.Click
        Dim i As Integer
        Dim j As Integer
        Dim jj As Integer

        Dim k As Integer
        Dim kk As Integer

        Try
            i = DGR.CurrentRow.Index       'selected row
            jj = DGR.Rows.Count - 1         'Tot Num OF ROW - 1 

            For k = 0 To WallSections.GetUpperBound(0)
                If DGR.Item(1, i).Value = CStr(k) + ": " + WallSections(k).Name Then
                    kk = k
                    Exit For
                End If
            Next k


            For j = 0 To jj
                If j <> i Then
                    DGR.Item(1, j).Value = DGR.Item(1, i).Value
                    DGR.Item(2, j).Value = DGR.Item(2, i).Value

                End If
            Next j



        Catch
        End Try


    End Sub
    ''' <summary>
    ''' Serves three buttons. Each button's Tag is converted to Boolean and written to both the
    ''' checkbox and Wtemp, so the Tag alone decides the result; a Tag that cannot be converted is
    ''' ignored.
    ''' </summary>
    Private Sub BTN_Slave_MainWall_Click(sender As Object, e As EventArgs) Handles BTN_Slave_ElementsSlave.Click, BTN_Slave_ElementMaster.Click, BTN_Slave_MainWall.Click

        Try
            Dim b As Boolean
            b = sender.Tag
            CHK_IsSlave.Checked = b
            Wtemp.IsSlave = b
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' The passive elevation box and its label are shown and enabled only while the checkbox is
    ''' checked.
    ''' </summary>
    Private Sub CHK_UsePassiveEL_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UsePassiveEL.CheckedChanged
        TXT_PassElev.Enabled = CHK_UsePassiveEL.Checked
        TXT_PassElev.Visible = CHK_UsePassiveEL.Checked
        LAB_L7.Visible = CHK_UsePassiveEL.Checked
    End Sub


    ''' <summary>
    ''' While the Rtemp drawing is on, the wall length inputs are hidden. The invalidation then
    ''' redraws through DrawWallSectionTemp, which adds the Rtemp drawing.
    ''' </summary>
    Private Sub CHK_UseRT_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UseRT.CheckedChanged
        Dim UsePigri As Boolean

        UsePigri = True

        If CHK_UseRT.Checked = True Then
            UsePigri = False
        End If

        Label19.Visible = UsePigri
        TXT_Lwall.Visible = UsePigri
        LAB_L3.Visible = UsePigri

        Me.Invalidate()

    End Sub
    ''' <summary>
    ''' On a user click, UpdateWallList receives the new check state before the redraw.
    ''' </summary>
    Private Sub CHK_UseRT_click(sender As Object, e As EventArgs) Handles CHK_UseRT.Click
        Dim UsePigri As Boolean

        UsePigri = True

        Call UpdateWallList(CHK_UseRT.Checked)

        Me.Invalidate()

    End Sub

End Class
