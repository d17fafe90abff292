' Provides a modal dialog for editing one retaining wall: its outline dimensions, an optional key,
' back and front slopes, stem, toe, heel, materials, the shrinkage bar and the reinforcement for
' each segment. The second constructor loads the wall into the controls and into a working copy,
' Rtemp, then blocks in ShowDialog. Every validated edit runs GetTempWall, which reads the
' controls back into Rtemp, rebuilds its outline path and rebar grid, and requests a repaint of
' the preview. Only when OK sets GetValues does the constructor copy the form and Rtemp into the
' stored wall, or into every section wall linked to a shared template, and then re-examine the
' section links.
Imports NORNETO.MOD_RT_WALL
Public Class FRM_RT_Wall
    ''' <summary>
    ''' Set to True only by BTNOk_Click. The constructor reads it after ShowDialog returns to decide
    ''' whether the edits are written back, and hands it to the caller through GetVals.
    ''' </summary>
    Private GetValues As Boolean = False
    ''' <summary>
    ''' Holds the drawing bounds and scale for the preview. Form_Paint recomputes the bounds from
    ''' Rtemp on every paint, so only the defaults set in the constructor carry over between paints.
    ''' </summary>
    Private MyGLOBALXY As MODgraphs.GraphSetting
    ''' <summary>
    ''' Holds the parent design section resolved from the caller's index. It is used for loading,
    ''' for writing back, for the IsCalculated checks and for the wall outline in GetTempWall.
    ''' </summary>
    Private nSectionCur As Int32

    ''' <summary>
    ''' Working copy that every handler edits. The form's text boxes hold the dimensions, while the
    ''' rebar arrays and the shrinkage bar live only here until GetForm copies them out on OK.
    ''' </summary>
    Private Rtemp As RT_Wall

    ''' <summary>
    ''' Builds the form and passes it, with the given XML document and node, to AddControlFormToXml.
    ''' It does not load a wall or show the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        Me.InitializeComponent()
        Me.InitFormLocale()

        Call AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' IsSectionB selects the wall being edited: False means the wall at Windex1 in the parent
    ''' section, True means the shared template RT_WallSections(nSectionCur). GetVals is ByRef so
    ''' the caller learns whether the dialog was confirmed.
    ''' </summary>
    Public Sub New(ByVal IsSectionB As Boolean, ByRef GetVals As Boolean, ByVal nSectionCur1 As Integer, ByVal Windex1 As Integer)
        Me.InitializeComponent()
        Me.InitFormLocale()

        ' The material lists must be filled before Update_RT_Form sets CBX_ConcMat and
        ' CBX_RebarMat by SelectedIndex, because an index past the loaded items would throw.
        Call UpdateMaterials1()
        ' Only unit systems numbered 2 and above replace the designer's length label with the
        ' project's unit text.
        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then
            Me.LAB_D1.Text = MODprojectInfo.GeneralInfo.UnitD
        End If
        Me.nSectionCur = nSectionCur1
        ' From here on nSectionCur is the parent section returned by GetMyDSparent, not the
        ' caller's index nSectionCur1.
        Me.nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, Me.nSectionCur)

        Call SetDefaultGlobal(Me.MyGLOBALXY, MODprojectInfo.GeneralInfo)
        ' Rebar names are loaded into the grid's bar-type column and the shrinkage combo before
        ' any wall data is shown, so the names written into those controls match existing items.
        Call Update_RebarItems()

        ' The results grids are fed from the wall at Windex1 in the caller's section nSectionCur1.
        ' UpdateRT_Wall_FormResults checks IsCalculated on the parent section.
        Call UpdateRT_Wall_FormResults(DesignSections(nSectionCur1).RT_Wal(Windex1))

        If Not IsSectionB Then
            Call Update_RT_Form(DesignSections(nSectionCur).RT_Wal(Windex1))
            Call Update_RT_REBARS(DesignSections(nSectionCur).RT_Wal(Windex1))
            ' Rtemp becomes a copy of the stored wall only after the controls are filled. From
            ' here on the handlers change Rtemp and leave the stored wall untouched until OK.
            MOD_RT_WALL.Copy_RT_Wall(DesignSections(nSectionCur).RT_Wal(Windex1), Me.Rtemp)


        Else
            Call Update_RT_Form(RT_WallSections(nSectionCur))
            Call Update_RT_REBARS(RT_WallSections(nSectionCur))
            MOD_RT_WALL.Copy_RT_Wall(RT_WallSections(nSectionCur), Me.Rtemp)
        End If
        Me.TXT_Rs_S.Enabled = True

        ' Blocks until BTNOk or BTNCancel hides the form. Everything below runs after the user has
        ' closed the dialog.
        Me.ShowDialog()
        If Me.GetValues Then
            Call MOD_DesignSections.UpdateBitmapsNow(DesignSections, False, nSectionCur)

            If Not IsSectionB Then
                Call GetForm(DesignSections(nSectionCur).RT_Wal(Windex1), True)
                Call MOD_RT_WALL.Set_RT_WallPath(DesignSections(nSectionCur).RT_Wal(Windex1), DesignSections(nSectionCur).MyWall(Windex1), DesignSections(nSectionCur).ProjectInfo)
            Else
                Call GetForm(RT_WallSections(nSectionCur), True)
                Dim ns As Integer
                Dim nw As Integer
                ' Every wall in every design section that uses a template and points at this
                ' template index receives a copy of the edited template. Its outline path is then
                ' rebuilt against that section's own wall and project info.
                For ns = 0 To DesignSections.GetUpperBound(0)
                    For nw = 0 To DesignSections(ns).MyWall.GetUpperBound(0)
                        If DesignSections(ns).UseRT_Wall(nw) Then
                            If DesignSections(ns).MyRT_WallIndex(nw) = nSectionCur Then
                                MOD_RT_WALL.Copy_RT_Wall(RT_WallSections(nSectionCur), DesignSections(ns).RT_Wal(nw))
                                MOD_RT_WALL.Set_RT_WallPath(DesignSections(ns).RT_Wal(nw), DesignSections(ns).MyWall(nw), DesignSections(ns).ProjectInfo)
                            End If
                        End If
                    Next
                Next
            End If

            ' Runs after any write-back, whether to a single wall or through a template, so the
            ' link check sees the updated walls.
            Call MOD_DesignSections.ExamineAllLinks(Me.nSectionCur, DesignSections)
        End If
        ' Hide rather than Close leaves the form object in place after the constructor returns.
        GetVals = Me.GetValues
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Copies a wall's fields into the controls and sets which key and slope boxes are visible. It
    ''' reads R but, apart from the blank-name case, does not change Rtemp.
    ''' </summary>
    Private Sub Update_RT_Form(ByRef R As RT_Wall)

        Try
            Dim ss As String = R.Name
            ' An empty name is shown and stored as a single space, matching TXT_Name_Validated.
            If ss = "" Then
                ss = " "
                Me.Rtemp.Name = ss
            End If
            Me.TXT_Name.Text = ss
        Catch ex As Exception

        End Try


        Me.TXT_Th.Text = R.Th
        Me.TXT_Tk.Text = R.Tk
        Me.TXT_Ts.Text = R.Ts
        Me.TXT_Tt.Text = R.Tt
        Me.TXT_Xh.Text = R.Xh
        Me.TXT_Xk.Text = R.Xk
        Me.TXT_Xs.Text = R.Xs
        Me.TXT_Xt.Text = R.Xt
        Me.TXT_Yk.Text = R.Yk
        Me.TXT_Ys.Text = R.Ys
        Me.TXT_H.Text = R.H
        Me.TXT_B.Text = R.B
        Me.CHK_DrainBackFace.Checked = R.DrainBackFace
        Me.CHK_UseEdgeDrive.Checked = R.UseDriveAtBackEdge

        ' The key checkbox and the visibility of its three boxes are set together here, because
        ' CHK_UseKey_CheckedChanged may not fire when the value is unchanged.
        If R.UseKey Then
            Me.CHK_UseKey.Checked = True
            Me.TXT_Xk.Visible = True
            Me.TXT_Yk.Visible = True
            Me.TXT_Tk.Visible = True
        Else
            Me.CHK_UseKey.Checked = False
            Me.TXT_Xk.Visible = False
            Me.TXT_Yk.Visible = False
            Me.TXT_Tk.Visible = False
        End If

        If R.UseBackSlope Then
            Me.CHK_BackWall.Checked = True
            Me.TXT_Xh.Visible = True
            Me.TXT_Ys.Visible = True
        Else
            Me.CHK_BackWall.Checked = False
            Me.TXT_Xh.Visible = False
            Me.TXT_Ys.Visible = False

        End If
        If R.UseFrontSlope Then
            Me.CHK_Front_Wall.Checked = True
            Me.TXT_Xt.Visible = True
        Else
            Me.CHK_Front_Wall.Checked = False
            Me.TXT_Xt.Visible = False
        End If

        Me.CHK_Stem.Checked = R.UseStem
        Me.CHK_UseToe.Checked = R.UseToe
        Me.CHK_UseHeel.Checked = R.UseHeel

        Me.CBX_Rshrink.Text = R.REB_Shrink.Name
        Me.TXT_Rs_S.Text = R.REB_ShrinkS

        ' These indexes must lie within the lists loaded by UpdateMaterials1, or the assignment
        ' throws.
        Me.CBX_ConcMat.SelectedIndex = R.ConcMatIndex
        Me.CBX_RebarMat.SelectedIndex = R.ConcSteelIndex

        ' R.Type indexes both the image list and the type list view, so both must hold at least
        ' Type+1 entries.
        Me.PictureBox1.Image = Me.ImageList1.Images.Item(R.Type)
        Me.ListViewType.Items(R.Type).Selected = True



    End Sub
    ''' <summary>
    ''' Fills the two rebar name lists in the order of the global Rebars array. Any exception, such
    ''' as Rebars being unset, is swallowed and leaves the lists partly filled.
    ''' </summary>
    Private Sub Update_RebarItems()
        Dim i As Integer
        Try
            For i = 0 To Rebars.GetUpperBound(0)
                Me.REB_TYPE.Items.Add(Rebars(i).Name)
                Me.CBX_Rshrink.Items.Add(Rebars(i).Name)
            Next i
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows one grid row per reinforcement segment of R. Columns: 0 is the use flag as 0 or 1, 1
    ''' and 2 are the start and end letters of the segment, 3 is the bar name, 4 is spacing, 5 is
    ''' count, 6 is cover and 7 is area.
    ''' </summary>
    Private Sub Update_RT_REBARS(ByRef R As RT_Wall)
        Dim i As Integer
        Dim NumRows As Integer
        Dim CurRow As DataRow
        Dim C As Integer
        Dim A As Integer
        Try
            ' GetUpperBound throws when R.REB has no array. The Catch block below then builds
            ' default arrays instead.
            NumRows = R.REB.GetUpperBound(0)
            Me.DGR.Rows.Clear()
            For i = 0 To NumRows
                Me.DGR.Rows.Add(CurRow)
            Next i
            ' Chr(65) is "A", so the rows are labelled A, B, C and so on.
            C = 65
            Me.DGR.SuspendLayout()
            For i = 0 To NumRows
                Select Case R.REB_Use(i)
                    Case False
                        Me.DGR.Item(0, i).Value = 0
                    Case True
                        Me.DGR.Item(0, i).Value = 1
                End Select
                Me.DGR.Item(1, i).Value = Chr(C + i)
                ' The last row's end letter wraps back to "A", so the segments form a closed loop.
                ' For three rows the pairs are A-B, B-C and C-A.
                If i < NumRows Then
                    Me.DGR.Item(2, i).Value = Chr(C + i + 1)
                Else
                    Me.DGR.Item(2, i).Value = Chr(C)
                End If
                Me.DGR.Item(3, i).Value = R.REB(i).Name
                Me.DGR.Item(4, i).Value = R.REB_S(i)
                Me.DGR.Item(5, i).Value = R.REB_N(i)
                Me.DGR.Item(6, i).Value = R.REB_C(i)
                Me.DGR.Item(7, i).Value = R.REB_Ast(i)
            Next i
            Me.DGR.ResumeLayout()
        Catch ex As Exception
            Try
                ' Sizes the defaults from the outline points: an x array with upper bound 6 (7
                ' points) gives NumRows = 5, so 6 segments and 6 rows.
                NumRows = R.x.GetUpperBound(0) - 1
                A = NumRows
                ReDim R.REB(A)
                ReDim R.REB_C(A)
                ReDim R.REB_S(A)
                ReDim R.REB_Use(A)
                ReDim R.REB_N(A)
                ReDim R.REB_Ast(A)
                C = 65

                Me.DGR.SuspendLayout()
                Me.DGR.Rows.Clear()
                For i = 0 To NumRows
                    Me.DGR.Rows.Add()
                    ' Each default row is in use and has the first rebar, cover 3, spacing 6 and
                    ' count 1. Its area therefore equals that bar's Ast.
                    R.REB_Use(i) = True
                    R.REB(i) = Rebars(0)
                    R.REB_C(i) = 3
                    R.REB_S(i) = 6
                    R.REB_N(i) = 1
                    R.REB_Ast(i) = R.REB(i).Ast

                    Select Case R.REB_Use(i)
                        Case False
                            Me.DGR.Item(0, i).Value = 0
                        Case True
                            Me.DGR.Item(0, i).Value = 1
                    End Select
                    Me.DGR.Item(1, i).Value = Chr(C + i)
                    If i < NumRows Then
                        Me.DGR.Item(2, i).Value = Chr(C + i + 1)
                    Else
                        Me.DGR.Item(2, i).Value = Chr(C)
                    End If
                    Me.DGR.Item(3, i).Value = R.REB(i).Name
                    Me.DGR.Item(4, i).Value = R.REB_S(i)
                    Me.DGR.Item(5, i).Value = R.REB_N(i)
                    Me.DGR.Item(6, i).Value = R.REB_C(i)
                    Me.DGR.Item(7, i).Value = R.REB_Ast(i)

                Next i
                Me.DGR.ResumeLayout()
            Catch ex1 As Exception

            End Try


        End Try

    End Sub
    ''' <summary>
    ''' Fills the sliding and bearing result grids only when the parent section is calculated. The
    ''' project info and section passed come from ModMain.nDesignSection, and the wall from the
    ''' argument R.
    ''' </summary>
    Private Sub UpdateRT_Wall_FormResults(ByVal R As RT_Wall)
        If DesignSections(nSectionCur).IsCalculated Then
            With Me
                Call MOD_RT_WALL.Rt_Wall_PassResultsToGrid(.DGR_sliding, .DGR_bearing, DesignSections(ModMain.nDesignSection).ProjectInfo, DesignSections(ModMain.nDesignSection), R)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Handles the paint events of both the panel and the form. It draws onto a Graphics created
    ''' from Panel1 and disposes it at the end. Any exception, such as Rtemp having no points yet,
    ''' silently skips the drawing.
    ''' </summary>
    Private Sub Form_Paint(ByVal sender As Object, ByVal pe As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint, Me.Paint
        Dim myg As System.Drawing.Graphics = Me.Panel1.CreateGraphics()
        Dim n, i As Integer
        Dim LenX, LenY As Integer
        Dim UnitsV As Double
        Dim dwi As Double = 60
        Dim dhe As Double = 40
        Try

            ' The drawable area leaves margins: a 540 x 350 panel gives LenX = 500 and LenY = 300.
            LenY = Me.Panel1.Height - 50
            LenX = Me.Panel1.Width - 40
            myg.Clear(Me.Panel1.BackColor)
            n = Rtemp.x.GetUpperBound(0)
            myGLOBALXY.Xmin = Rtemp.x(0)
            myGLOBALXY.Xmax = Rtemp.x(0)
            myGLOBALXY.Ymin = Rtemp.y(0)
            myGLOBALXY.Ymax = Rtemp.y(0)
            ' Scans every outline point for the x and y extents, starting from point 0.
            For i = 1 To n
                myGLOBALXY.Xmin = Math.Min(Rtemp.x(i), myGLOBALXY.Xmin)
                myGLOBALXY.Xmax = Math.Max(Rtemp.x(i), myGLOBALXY.Xmax)
                myGLOBALXY.Ymin = Math.Min(Rtemp.y(i), myGLOBALXY.Ymin)
                myGLOBALXY.Ymax = Math.Max(Rtemp.y(i), myGLOBALXY.Ymax)
            Next i
            ' Widens only the x range, by 2 units on each side. The y range stays tight to the
            ' outline.
            myGLOBALXY.Xmin = myGLOBALXY.Xmin - 2
            myGLOBALXY.Xmax = myGLOBALXY.Xmax + 2

            Call MODgraphs.SetDrawingScales(myGLOBALXY, LenX, LenY, dwi, dhe)

            ' Using the smaller of the two scales for both axes keeps the wall's proportions, so
            ' it fits in whichever direction is tighter.
            UnitsV = Math.Min(myGLOBALXY.ScaleX, myGLOBALXY.ScaleY)
            myGLOBALXY.ScaleX = UnitsV
            myGLOBALXY.ScaleY = UnitsV

            Call MOD_RT_WALL.Draw_RetainingWall(myg, myGLOBALXY, dwi, dhe, Rtemp, Show_Reinforcement, GeneralInfo.UnitSystem, GeneralInfo, True, True)
            Call MOD_RT_WALL.Draw_RT_WallPoints(myg, Rtemp, myGLOBALXY, dwi, dhe, 2)

        Catch ex As Exception
        End Try
        Try

        Catch ex As Exception

        End Try
        myg.Dispose()

    End Sub
    ''' <summary>
    ''' Rebuilds Rtemp from the current controls and redraws. GetForm is called with False so Rtemp
    ''' keeps its own rebar arrays. The outline is rebuilt with wall 0 of the parent section, the
    ''' rebar arrays are resized to match the new RL segment count, and the grid is refreshed.
    ''' </summary>
    Private Sub GetTempWall()
        Dim nn As Integer
        Dim C As Integer
        Dim i As Integer
        Dim n As Integer
        Try
            Call GetForm(Rtemp, False)
            Call MOD_RT_WALL.Set_RT_WallPath(Rtemp, DesignSections(nSectionCur).MyWall(0), DesignSections(nSectionCur).ProjectInfo)
            n = Rtemp.RL.GetUpperBound(0)
            Call RT_Wall_RedimREB(Rtemp, n)

        Catch ex As Exception

        End Try
        Try
            ' Runs even when the rebuild above failed, so the grid still reflects whatever Rtemp
            ' holds.
            Call Update_RT_REBARS(Rtemp)
        Catch ex As Exception

        End Try
        ' Invalidating the form raises Me.Paint, which Form_Paint also handles, so the preview is
        ' redrawn.
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Throws with a message the caller can show for an empty, non-numeric or negative entry. It
    ''' uses late binding on sender.Text, so any control with a Text property works.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        Dim num As Double
        Dim that As Boolean
        Dim value As String
        If sender.Text.Length = 0 Then
            Throw New System.Exception("This is a required field")
        End If
        value = sender.Text
        that = IsNumeric(value)
        If Not that Then
            Throw New System.Exception("Enter a numeric value")
        End If
        If that Then
            ' The text is converted to a Double without rounding, so any negative value such as
            ' "-0.4" fails.
            num = sender.Text
            If num < 0 Then
                Throw New System.Exception("Enter a positive value")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike ValidatePositiveNumber, an empty box is filled with "0" rather than rejected, so the
    ''' caller's later numeric conversion gets zero. Sign is not checked here.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        Dim num As Long
        Dim that As Boolean
        Dim value As String
        If sender.Text.Length = 0 Then
            sender.Text = "0"
        Else
            value = sender.Text
            that = IsNumeric(value)
            If Not that Then
                Throw New System.Exception("Enter a numeric value")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Validated handlers run only after the matching Validating handler did not cancel. They
    ''' clear that control's error mark and rebuild the preview from all fields.
    ''' </summary>
    Private Sub TXT_BH_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_B.Validated, TXT_H.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Call GetTempWall()
    End Sub

    Private Sub TXT_Y_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Ys.Validated, TXT_Yk.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Call GetTempWall()

    End Sub
    Private Sub TXT_X_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Xs.Validated, TXT_Xt.Validated, TXT_Xh.Validated, TXT_Xk.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Call GetTempWall()
    End Sub

    Private Sub TXT_T_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Ts.Validated, TXT_Tt.Validated, TXT_Th.Validated, TXT_Tk.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Call GetTempWall()

    End Sub
    ''' <summary>
    ''' Each Validating handler cancels on error, which keeps focus in the box, and shows the
    ''' message through ErrorProvider1. A conversion error from the text also lands in the Catch and
    ''' is shown the same way.
    ''' </summary>
    Private Sub TXT_Xh_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Xh.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Xk_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Xk.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            ' Key position plus key thickness may not exceed the base length. With B = 10, Xk = 4
            ' and Tk = 7 the total is 11, so the entry is rejected. Equality is allowed.
            If n + CDbl(TXT_Tk.Text) > CDbl(TXT_B.Text) Then
                Throw New System.Exception("Key thickness and distance to left corner should be less than the base length in total")
            End If
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If

        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Xs_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Xs.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Xt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Xt.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Yk_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Yk.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Ys_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Ys.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub

    Private Sub TXT_H_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_H.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_B_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_B.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Th_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Th.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Tk_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Tk.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            ' Applies the same key-fits-in-base check as TXT_Xk_Validating, with the roles of the
            ' two boxes swapped, so editing either one rechecks the sum.
            If n + CDbl(TXT_Xk.Text) > CDbl(TXT_B.Text) Then
                Throw New System.Exception("Key thickness and distance to left corner should be less than the base length in total")
            End If
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If

        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Ts_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Ts.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Tt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Tt.Validating
        Dim n As Double
        Dim MinimumX As Double
        Dim MaximumX As Double
        Try
            Call ValidateNumber(sender)
            n = sender.Text
            If n < 0 Then
                Throw New System.Exception("X must be between " + CStr(Math.Round(MinimumX, 2)) + " & " + CStr(Math.Round(MaximumX, 2)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Stores the spacing in Rtemp before the rebuild. GetForm reads the same box again.
    ''' </summary>
    Private Sub TXT_Rs_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Rs_S.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Rtemp.REB_ShrinkS = TXT_Rs_S.Text
        Call GetTempWall()

    End Sub
    ''' <summary>
    ''' Requires a non-negative number, then warns when the spacing exceeds 18 for unit systems
    ''' below 2 (labelled "in"), or 40 in the project's length unit otherwise. For example, 24 in
    ''' the first case prompts to use 18. Yes replaces the text. No keeps the entry and validation
    ''' still passes.
    ''' </summary>
    Private Sub TXT_Rs_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Rs_S.Validating
        Dim n As Double
        Dim mx As Double
        Dim unitd As String = "in"
        Dim M As String
        Dim rispo As Int32
        Try
            Call ValidatePositiveNumber(sender)
            n = sender.Text
            mx = 18
            If GeneralInfo.UnitSystem >= 2 Then
                mx = 40
                unitd = GeneralInfo.UnitD
            End If
            If n > mx Then
                unitd = "Shrinkage reinforcement spacing typically smaller than: " & CStr(mx) & " " & unitd & vbCrLf
                unitd = unitd & "Would you like to use: " & CStr(mx) & "?"
                rispo = MsgBox(unitd, MsgBoxStyle.YesNo, "DEEP: Warning Potentially Unsafe Value")
                If rispo = vbYes Then
                    n = mx
                    sender.Text = mx
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only a changed bar name triggers the lookup through RebarFrom and the rebuild. Any failure
    ''' is swallowed and leaves the previous bar in Rtemp.
    ''' </summary>
    Private Sub CBX_Rs_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Rshrink.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Try

            Dim z1 As String = Rtemp.REB_Shrink.Name
            Dim z2 As String = sender.Text
            Dim i As Integer
            If z1 <> z2 Then
                Dim R As Rebar = RebarFrom(Rebars, z2)

                Rtemp.REB_Shrink = R
                Call GetTempWall()
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Copies the controls into R. When GetRebB is True, R also receives a fresh copy of Rtemp's
    ''' rebar arrays, sized by Rtemp.REB. With False, R keeps its own arrays, which GetTempWall
    ''' relies on when R is Rtemp itself. The shrinkage bar, count and area always come from Rtemp.
    ''' </summary>
    Private Sub GetForm(ByRef R As RT_Wall, ByVal GetRebB As Boolean)
        R.Name = Me.TXT_Name.Text
        ' The text is converted implicitly to each field's type, so non-numeric text throws here.
        ' That is why the Validating handlers must pass first.
        R.Th = Me.TXT_Th.Text
        R.Tk = Me.TXT_Tk.Text
        R.Ts = Me.TXT_Ts.Text
        R.Tt = Me.TXT_Tt.Text
        R.Xh = Me.TXT_Xh.Text
        R.Xk = Me.TXT_Xk.Text
        R.Xs = Me.TXT_Xs.Text
        R.Xt = Me.TXT_Xt.Text
        R.Yk = Me.TXT_Yk.Text
        R.Ys = Me.TXT_Ys.Text
        R.H = Me.TXT_H.Text
        R.B = Me.TXT_B.Text
        R.DrainBackFace = CHK_DrainBackFace.Checked
        R.UseDriveAtBackEdge = CHK_UseEdgeDrive.Checked
        If Me.CHK_UseKey.Checked Then
            R.UseKey = True
        Else
            R.UseKey = False
        End If
        If Me.CHK_BackWall.Checked Then
            R.UseBackSlope = True
        Else
            R.UseBackSlope = False
        End If
        If Me.CHK_Front_Wall.Checked Then
            R.UseFrontSlope = True
        Else
            R.UseFrontSlope = False
        End If
        R.UseStem = Me.CHK_Stem.Checked
        R.UseToe = Me.CHK_UseToe.Checked
        R.UseHeel = Me.CHK_UseHeel.Checked
        If GetRebB Then
            Dim i, n As Integer
            n = Rtemp.REB.GetUpperBound(0)
            ReDim R.REB(n)
            ReDim R.REB_C(n)
            ReDim R.REB_S(n)
            ReDim R.REB_Use(n)
            ReDim R.REB_N(n)
            ReDim R.REB_Ast(n)
            For i = 0 To n
                R.REB_Use(i) = Rtemp.REB_Use(i)
                R.REB(i) = Rtemp.REB(i)
                R.REB_C(i) = Rtemp.REB_C(i)
                R.REB_N(i) = Rtemp.REB_N(i)
                R.REB_S(i) = Rtemp.REB_S(i)
                R.REB_Ast(i) = Rtemp.REB_Ast(i)
            Next i

        End If

        R.nRshrink = Rtemp.nRshrink
        R.REB_Shrink = Rtemp.REB_Shrink
        R.REB_ShrinkAS = Rtemp.REB_ShrinkAS
        R.REB_ShrinkS = Me.TXT_Rs_S.Text
        R.ConcMatIndex = Me.CBX_ConcMat.SelectedIndex
        R.ConcSteelIndex = Me.CBX_RebarMat.SelectedIndex
        ' The wall type changes only while a list item is selected. With no selection R.Type keeps
        ' its previous value.
        If Me.ListViewType.SelectedIndices.Count > 0 Then
            R.Type = Math.Max(Me.ListViewType.SelectedIndices(0), 0)
        End If
    End Sub

    ''' <summary>
    ''' Shows the three key dimension boxes and the key panel only while the key is used, then
    ''' rebuilds the preview.
    ''' </summary>
    Private Sub CHK_UseKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UseKey.CheckedChanged
        If CHK_UseKey.Checked = True Then
            Me.TXT_Xk.Visible = True
            Me.TXT_Yk.Visible = True
            Me.TXT_Tk.Visible = True
        End If
        If CHK_UseKey.Checked = False Then
            Me.TXT_Xk.Visible = False
            Me.TXT_Yk.Visible = False
            Me.TXT_Tk.Visible = False
        End If
        Call GetTempWall()

        PAN_ShearKey.Visible = CHK_UseKey.Checked
    End Sub

    Private Sub CHK_BackWall_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_BackWall.CheckedChanged
        If Me.CHK_BackWall.Checked Then
            Me.TXT_Xh.Visible = True
            Me.TXT_Ys.Visible = True
        Else
            Me.TXT_Xh.Visible = False
            Me.TXT_Ys.Visible = False

        End If
        Call GetTempWall()

    End Sub


    Private Sub CHK_Front_Wall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_Front_Wall.CheckedChanged
        If Me.CHK_Front_Wall.Checked Then
            Me.TXT_Xt.Visible = True
        Else
            Me.TXT_Xt.Visible = False
        End If
        Call GetTempWall()
    End Sub

    ''' <summary>
    ''' When the project holds results, OK asks for confirmation; LangNumber 1 selects the
    ''' alternative-language text. Confirming marks the project and the current stage of the parent
    ''' section as not calculated. Cancelling the prompt still closes the form, but GetValues stays
    ''' False, so the constructor writes nothing back.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click

        If NORNETO.IsCalculated Then
            Dim testo As String
            Dim rispo As Integer
            If NORNETO.LangNumber = 1 Then
                testo = "Questa azione cancellerà i risultati dell' analisi precedente." + vbCrLf
                testo = testo + "Si desidera procedere?"
                Beep()
                rispo = MsgBox(testo, MsgBoxStyle.OkCancel, "ParatiePlus: Avviso")
            Else
                testo = "This action will reset project results." + vbCrLf
                testo = testo + "Do you want to proceed?"
                Beep()
                rispo = MsgBox(testo, MsgBoxStyle.OkCancel, "DEEP: WARNING")

            End If
            If rispo = vbOK Then
                Me.GetValues = True
                NORNETO.IsCalculated = False
                DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur).IsCalculated = False
            End If
        Else
            Me.GetValues = True
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Closes without setting GetValues, so the constructor discards Rtemp and leaves the stored
    ''' wall unchanged.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Keeps the name in Rtemp and stores a blank as a single space, matching Update_RT_Form.
    ''' </summary>
    Private Sub TXT_Name_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Name.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim ss As String = sender.text
        Dim CFG As Integer
        If ss = "" Then
            ss = " "
        End If
        Rtemp.Name = ss
    End Sub

    ''' <summary>
    ''' Writes the edited cell into Rtemp's arrays by column. Row and column come from the current
    ''' cell, and a failed conversion is swallowed. Values outside the allowed ranges are ignored,
    ''' leaving the old array value while the grid shows the new text.
    ''' </summary>
    Private Sub DGR_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR.CellValidated
        Dim j As Integer = DGR.CurrentCell.ColumnIndex
        Dim i As Integer = DGR.CurrentCell.RowIndex
        Dim n As Integer = DGR.Rows.Count - 1
        Dim C As Integer
        Dim v As Double
        Dim t As String
        Dim R As Rebar
        R.Name = "NONE"
        Try
            t = DGR.Item(j, i).Value
            Select Case j
                Case 0
                    If t = "0" Then
                        Rtemp.REB_Use(i) = False
                    Else
                        Rtemp.REB_Use(i) = True
                    End If
                Case 1
                Case 2
                Case 3
                    ' An unknown bar name marks the row as custom, with zero area and diameter, so
                    ' its area must then be typed into column 7.
                    R = RebarFrom(Rebars, t)
                    If R.Name <> "NONE" Then
                        Rtemp.REB(i) = R
                        ' Area is bar area times bar count: a bar with Ast 0.31 and N = 3 gives
                        ' 0.93, which is written back into column 7.
                        Rtemp.REB_Ast(i) = Rtemp.REB(i).Ast * Rtemp.REB_N(i)
                        DGR.Item(7, i).Value = Rtemp.REB_Ast(i)
                    Else
                        Rtemp.REB(i).Name = "MyVALS"
                        Rtemp.REB(i).Ast = 0
                        Rtemp.REB(i).D = 0
                    End If
                Case 4
                    v = DGR.Item(j, i).Value
                    ' Spacing must be strictly positive, while count, cover and area also accept
                    ' zero.
                    If v > 0 Then
                        Rtemp.REB_S(i) = v
                    End If
                Case 5
                    v = DGR.Item(j, i).Value
                    If v >= 0 Then
                        ' The count is rounded to a whole number before the area is recomputed
                        ' from it.
                        Rtemp.REB_N(i) = Math.Round(v, 0)
                        Rtemp.REB_Ast(i) = Rtemp.REB(i).Ast * Rtemp.REB_N(i)
                        DGR.Item(7, i).Value = Rtemp.REB_Ast(i)
                    End If
                Case 6
                    v = DGR.Item(j, i).Value
                    If v >= 0 Then
                        Rtemp.REB_C(i) = v
                    End If
                Case 7
                    v = DGR.Item(j, i).Value
                    If v >= 0 Then
                        Rtemp.REB_Ast(i) = v
                    End If
            End Select

        Catch ex As Exception

        End Try
        Me.Invalidate()

    End Sub


    ''' <summary>
    ''' CHK_BackWall_CheckedChanged_1 also sets TXT_Ys visibility, so whichever of the two handlers
    ''' runs last decides it.
    ''' </summary>
    Private Sub CHK_Stem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_Stem.CheckedChanged
        Call GetTempWall()
        Me.TXT_Ys.Visible = Me.CHK_Stem.Checked
        Me.PAN_Stem.Visible = Me.CHK_Stem.Checked

    End Sub

    Private Sub CHK_UseToe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_UseToe.CheckedChanged
        ' The toe width box stays visible but is disabled without a toe, while its panel is
        ' hidden.
        Me.TXT_Xt.Enabled = Me.CHK_UseToe.Checked
        Call GetTempWall()

        PAN_ToeWidth.Visible = CHK_UseToe.Checked

    End Sub

    Private Sub CHK_UseHeel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_UseHeel.CheckedChanged
        Me.TXT_Xh.Enabled = Me.CHK_UseHeel.Checked
        Me.PAN_HeelWidth.Visible = Me.CHK_UseHeel.Checked
        Call GetTempWall()
    End Sub

    ''' <summary>
    ''' Keeps Rtemp's shrinkage bar in step with the list selection without a rebuild. A selection
    ''' of -1 from clearing the list is skipped.
    ''' </summary>
    Private Sub CBX_Rshrink_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_Rshrink.SelectedIndexChanged
        Try
            Dim i As Integer = CBX_Rshrink.SelectedIndex
            If i < 0 Then Exit Sub
            Dim nomex As String = CBX_Rshrink.Text
            Dim R As Rebar = RebarFrom(Rebars, nomex)
            Rtemp.REB_Shrink = R
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Each list is filled in its own Try, so a failure in one still loads the other.
    ''' </summary>
    Private Sub UpdateMaterials1()
        Try
            Call MOD_Materials.UpdateMaterialList(CBX_ConcMat, Concrete)
        Catch ex As Exception

        End Try
        Try
            Call MOD_Materials.UpdateMaterialList(CBX_RebarMat, RebarSteel)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the chosen concrete's properties, rounding unit weight and modulus to 3 decimals.
    ''' Index -1 during list clearing is skipped.
    ''' </summary>
    Private Sub CBX_ConcMat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_ConcMat.SelectedIndexChanged
        Dim i As Integer
        i = CBX_ConcMat.SelectedIndex
        If i < 0 Then Exit Sub
        Me.CBX_Fc.Text = Concrete(i).Fc
        Me.TXT_gConc.Text = Math.Round(Concrete(i).g, 3)
        Me.TXT_FcTP.Text = Concrete(i).FcTP
        Me.TXT_Econc.Text = Math.Round(Concrete(i).E, 3)

    End Sub

    Private Sub CBX_RebarMat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_RebarMat.SelectedIndexChanged
        Dim i As Integer
        i = CBX_RebarMat.SelectedIndex
        If i < 0 Then Exit Sub
        Me.CBX_fyRebar.Text = RebarSteel(i).Ft(0)

    End Sub
    Private Sub InitFormLocale()
        Call MOD_Localization.InitFormLocale(Me)
    End Sub


    ''' <summary>
    ''' Maps each of the 13 wall types (0 to 12) to the heel, toe, front, back and stem checkboxes
    ''' and shows that type's picture. Each change fires the matching CheckedChanged handler, and
    ''' with it a rebuild. Any other index leaves all five unchecked. With no selection,
    ''' SelectedIndices(0) throws and the Catch leaves everything unchanged.
    ''' </summary>
    Private Sub ListViewType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewType.SelectedIndexChanged
        Dim i, m As Integer
        Dim xb, xt, yb, xh, xs As Boolean
        Try
            m = ListViewType.SelectedIndices(0)
            i = m
            Select Case i
                Case 0
                    xh = True
                    xt = True
                Case 1
                    xb = True
                    xs = True
                Case 2
                    xs = True
                Case 3
                    xb = True
                Case 4
                    xh = True
                    xt = True
                    xb = True
                    xs = True
                Case 5
                    xh = True
                    xb = True
                    xs = True
                Case 6
                    xt = True
                    xb = True
                    xs = True
                Case 7
                    yb = True
                    xb = True
                    xs = True
                Case 8
                    xh = True
                    yb = True
                    xs = True
                Case 9
                    xt = True
                    yb = True
                    xb = True
                Case 10
                    xh = True
                    xt = True
                    yb = True
                    xb = True
                    xs = True
                Case 11
                    xh = True
                    yb = True
                    xb = True
                    xs = True
                Case 12
                    xt = True
                    yb = True
                    xb = True
                    xs = True
            End Select
            CHK_UseHeel.Checked = xh
            CHK_UseToe.Checked = xt
            CHK_Front_Wall.Checked = xs
            CHK_BackWall.Checked = xb
            CHK_Stem.Checked = yb
            Me.PictureBox1.Image = Me.ImageList1.Images.Item(m)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Label20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label20.Click

    End Sub

    ''' <summary>
    ''' The box is already checked here when the user has just turned the key on. If the current key
    ''' no longer fits within the base, defaults replace it.
    ''' </summary>
    Private Sub CHK_UseKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UseKey.Click
        If CHK_UseKey.Checked Then
            If IsNumeric(TXT_Xk.Text) AndAlso IsNumeric(TXT_Tk.Text) AndAlso IsNumeric(TXT_B.Text) AndAlso CDbl(TXT_Xk.Text) + CDbl(TXT_Tk.Text) > CDbl(TXT_B.Text) Then
                ' For B = 10 and H = 5 the defaults are Yk = 1, Xk = 2 and Tk = 6 (0.6 of B), so
                ' Xk + Tk = 8 fits within the base. TXT_H must be numeric, or CDbl throws.
                Me.TXT_Yk.Text = Math.Round(CDbl(TXT_H.Text) / 5, 3)
                Me.TXT_Xk.Text = Math.Round(CDbl(TXT_B.Text) / 5, 3)
                Me.TXT_Tk.Text = Math.Round(CDbl(TXT_B.Text) / 2 + CDbl(TXT_B.Text) / 10, 3)
                GetTempWall()
            End If
        End If
    End Sub


End Class
