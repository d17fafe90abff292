' Lets the user keep a list of wall sections in MyW1 and edit the one that is selected. The LST
' list box mirrors MyW1 by index, and nLST holds the selected position that most handlers read or
' write. Selecting an entry loads it into the form through UpdateMyWallForm and invalidates the
' form, which redraws a scaled plan preview of that wall in PIC_Draw. The new, delete and paste
' handlers keep MyW1, InWindex and LST in step, so one index names the same wall in all three.
' Checkbox handlers switch the steel section between pipe and beam, refill the section combo boxes
' and enable the material controls that suit the wall type, while the lagging routines keep the
' timber and concrete lagging lists in line with the wall's stored indices.
Imports System.Math
Imports System.Data.OleDb

Imports System.Drawing.Drawing2D

Imports TVDMATLIB

Imports NORNETO.My.Resources
Imports CBIOS4NET

Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every selection change, including when the add, delete and paste handlers set
    ''' LST.SelectedIndex from code.
    ''' </summary>
    Private Sub LST_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LST.SelectedIndexChanged
        nLST = LST.SelectedIndex
        ' InitVals is raised while the selected wall is copied into the controls and lowered again
        ' at the end of this handler.
        InitVals = True
        Try
            ' SelectedIndex is -1 when nothing is selected; clamping it to 0 loads the first wall
            ' instead.
            nLST = Max(0, nLST)
            UpdateMyWallForm(MyW1(nLST))
        Catch ex As Exception

        End Try
        ' Invalidating raises MyForm_Invalidate, which redraws the preview for the new selection.
        Me.Invalidate()

        If InitVals Then InitVals = False

    End Sub

    ''' <summary>
    ''' Adds a wall by growing MyW1 by one slot and copying the current last wall into it, so the
    ''' new wall starts with the last wall's properties.
    ''' </summary>
    Private Sub BTNNew_Click(sender As Object, e As EventArgs) Handles RBTN_New.Click

        Try
            Dim Nw As Integer

            ' Example: with walls 0 to 2, Nw becomes 3, MyW1 grows to four entries, and wall 3 is
            ' a copy of wall 2 named "New wall 3".
            Nw = MyW1.GetUpperBound(0)
            Nw = Nw + 1
            ReDim Preserve MyW1(Nw)
            CopyWall(MyW1(Nw - 1), MyW1(Nw), 0, False, False, False, False, False, DesignSections(0), False, 0, False, False, False, 0, False)
            MyW1(Nw).Name = "New wall " & CStr(Nw)
            LST.Items.Add(MyW1(Nw).Name)
            LST.SelectedIndex = Nw
            ' InWindex is kept the same length as MyW1, and its new slot gets -1.
            ReDim Preserve InWindex(Nw)
            InWindex(Nw) = -1

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Deletes the selected wall after confirmation; Nw must be above 0, so the last remaining wall
    ''' can't be deleted.
    ''' </summary>
    Private Sub BTNdelete_Click(sender As Object, e As EventArgs) Handles RBTN_DEL.Click
        Dim MB As Integer
        Try
            Dim Nw As Integer
            Dim Msg As String

            Nw = MyW1.GetUpperBound(0)
            If Nw > 0 Then
                Msg = "This action will erase this wall section." & vbNewLine
                Msg = Msg & "Would you like to proceed?"

                MB = MsgBox(Msg, MsgBoxStyle.YesNo, "Warning: Delete section?")
                ' 6 is the value MsgBox returns for Yes (MsgBoxResult.Yes).
                If MB = 6 Then
                    ' The wall, its InWindex entry and its list item are removed at the same
                    ' index, so the three collections stay aligned.
                    Delete_WallArray(MyW1, nLST)
                    Array_RemoveItem(InWindex, nLST)
                    Dim nDel As Integer = nLST
                    LST.Items.RemoveAt(nLST)
                    ' The selection moves to the item that took the deleted one's place, or to the
                    ' new last item; e.g. deleting index 4 of 5 items leaves 4 items and selects
                    ' index 3.
                    nLST = Min(nDel, LST.Items.Count - 1)
                    nLST = Max(nLST, 0)
                    LST.SelectedIndex = nLST
                End If
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Copy only remembers the source index; the properties are read from MyW1 at paste time, so
    ''' edits made to the source before pasting are carried over.
    ''' </summary>
    Private Sub BTN_Copy_Click(sender As Object, e As EventArgs) Handles RBTN_Copy.Click
        CopyIndex1 = LST.SelectedIndex
    End Sub

    Private Sub BTN_Paste_Click(sender As Object, e As EventArgs) Handles RBTN_Paste.Click
        Dim MB As Integer
        Dim Msg As String

        ' The clamp pulls the remembered index back inside the list if walls were deleted after
        ' copying; a negative index ends the paste.
        CopyIndex1 = Min(LST.Items.Count - 1, CopyIndex1)
        If CopyIndex1 < 0 Then Exit Sub

        Msg = "This action will replace wall properties for" & vbNewLine
        Msg = Msg & "Wall " & CStr(nLST) & ": " & MyW1(nLST).Name & " with properties from" & vbNewLine
        Msg = Msg & "From wall " & CStr(CopyIndex1) & ": " & MyW1(CopyIndex1).Name & ". " & vbNewLine
        Msg = Msg & "Would you like to proceed?"
        Try
            MB = MsgBox(Msg, MsgBoxStyle.YesNo, "Warning: Section properties")
            If MB = 6 Then
                ' Overwrites the selected wall nLST with the copied wall, using the same CopyWall
                ' arguments as BTNNew_Click.
                CopyWall(MyW1(CopyIndex1), MyW1(nLST), 0, False, False, False, False, False, DesignSections(0), False, 0, False, False, False, 0, False)
            End If
            LST.SelectedIndex = nLST
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Works out which material controls apply to wall W from its WallType and options, then
    ''' enables them: EC for concrete, ES for steel, ER for rebar, ES2 for the two section combo
    ''' boxes, and IPCE for the concrete-in-pipe field.
    ''' </summary>
    Private Sub Enable_Materials(W As Wall)
        Dim EC As Boolean
        Dim ES As Boolean
        Dim ER As Boolean
        Dim IPCE As Boolean = False
        Dim ES2 As Boolean = False

        ' A WallType outside 0 to 7 leaves EC, ES and ER at False, the same result as rock.
        Select Case W.WallType
            Case 0 ' C-beam/sheeting

                ' Reinforced walls use concrete and rebar but no steel; plain concrete turns rebar
                ' off again.
                If W.UseReinforcement Then
                    EC = True
                    ES = False
                    ER = True
                    If W.UsePlainConcrete = True Then ER = False
                Else
                    ES2 = True
                    ' Unreinforced C-beam walls use a steel section, and only a concrete-filled
                    ' pipe also enables the concrete-in-pipe field.
                    If Not W.Beam.IsPipe Then
                        EC = False
                        ES = True
                        ER = False
                    Else
                        If W.FillWConcrete Then
                            EC = False
                            ES = True
                            ER = False
                            IPCE = True
                        Else
                            ER = False
                            EC = False
                            ES = True
                        End If
                    End If
                End If

            Case 1 ' Plane sheeting
                EC = False
                ES = True
                ER = False
            Case 2 ' D-CWS

                If W.UseReinforcement Then
                    EC = True
                    ES = False
                    ER = True
                    If W.UsePlainConcrete = True Then ER = False
                Else
                    ES2 = True
                    ER = False
                    EC = True
                    ES = True
                    IPCE = True
                End If

            Case 3 ' CCWS

                If W.UseReinforcement Then
                    ER = True
                    EC = True
                    ES = False
                    If W.UsePlainConcrete = True Then ER = False
                Else
                    ES2 = True
                    ER = False
                    EC = True
                    ES = True
                    IPCE = True
                End If
            Case 4 ' Green wall
                EC = True
                ER = True
                ES = False
            Case 5 ' Pile wall
                ES2 = True
                EC = True
                ES = True
                ER = False
                IPCE = True
            Case 6 ' Rock
                EC = False
                ES = False
                ER = False
            Case 7 ' Soilnail wall
                EC = True
                ER = True
                ES = False
        End Select

        ' Section type
        CBX_SoldierPile1.Enabled = ES2
        CBX_SteelSection.Enabled = ES2

        ' Concrete and steel materials
        GRB_Conc.Enabled = EC
        ' The second concrete group and the first steel group are enabled for every wall type.
        GRB_Conc2.Enabled = True
        GRB_Steel.Enabled = True
        GRB_Steel2.Enabled = ES

        ' Material classes
        CBX_ConcMat.Enabled = EC
        CBX_RebarMat.Enabled = ER
        CBX_SteelMat.Enabled = ES

        ' Reduction for concrete in pipe
        TXT_ConcIeffect.Enabled = IPCE


    End Sub

    ''' <summary>
    ''' Writes the pipe or beam choice into the selected wall's Beam flags and reloads both section
    ''' combo boxes from the pipe or beam list for the design section's size standard.
    ''' </summary>
    Private Sub CHK_IsPipe_Click(sender As Object, e As EventArgs) Handles CHK_IsPipe.Click
        Dim ME1 As Integer
        Try
            ME1 = LST.SelectedIndex
        Catch ex As Exception
        End Try

        If CHK_IsPipe.Checked = True Then
            TXT_tfSP.Enabled = False
            TXT_Bf.Enabled = False
            TXT_kSP.Enabled = False
            GroupBox15.Enabled = True
            MyW1(ME1).Beam.IsBeam = False
            MyW1(ME1).Beam.IsPipe = True
            MyW1(ME1).Beam.IsChannel = False
            Try
                CBX_SoldierPile1.Items.Clear()
                CBX_SteelSection.Items.Clear()
                UpdatePipeListFromDB("~", CBX_SoldierPile1, DesignSections(nDesignSection).SizeStandard)
                UpdatePipeListFromDB("~", CBX_SteelSection, DesignSections(nDesignSection).SizeStandard)
            Catch ex As Exception
            End Try

        Else
            TXT_tfSP.Enabled = True
            TXT_Bf.Enabled = True
            TXT_kSP.Enabled = True
            GroupBox15.Enabled = False
            MyW1(ME1).Beam.IsBeam = True
            MyW1(ME1).Beam.IsPipe = False
            MyW1(ME1).Beam.IsChannel = False
            Try
                CBX_SoldierPile1.Items.Clear()
                CBX_SteelSection.Items.Clear()
                UpdateBeamListFromDataBase(CBX_SoldierPile1, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, False, False)
                UpdateBeamListFromDataBase(CBX_SteelSection, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, False, False)
            Catch ex As Exception
            End Try

        End If

        LAB_Pipe.Visible = CHK_IsPipe.Checked


    End Sub


    ''' <summary>
    ''' CheckedChanged also fires when Checked is set from code, and this handler only changes
    ''' layout: for pipes it hides the flange, k, Cw and rT fields and relabels the thickness as tP,
    ''' then reloads the section lists. Unlike the Click handler, it leaves the wall's Beam flags as
    ''' they are.
    ''' </summary>
    Private Sub CHK_IsPipe_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_IsPipe.CheckedChanged

        If CHK_IsPipe.Checked = True Then
            TXT_tfSP.Enabled = False
            TXT_Bfsp.Enabled = False
            TXT_kSP.Enabled = False
            GroupBox15.Enabled = True
            LabelTw.Text = "tP"
            TXT_Bfsp.Visible = False
            D_bf.Visible = False
            LAB_D2.Visible = False
            TXT_tfSP.Visible = False
            TXT_tfLab.Visible = False
            LAB_D4.Visible = False
            TXT_kSP.Visible = False
            Label30.Visible = False
            LAB_D7.Visible = False
            TXT_CwSP.Visible = False
            LAB_Cw.Visible = False
            D_Cw.Visible = False
            TXT_rTSP.Visible = False
            LAB_D8.Visible = False
            D_rt.Visible = False
            Try
                CBX_SoldierPile1.Items.Clear()
                CBX_SteelSection.Items.Clear()
                UpdatePipeListFromDB("~", CBX_SoldierPile1, DesignSections(nDesignSection).SizeStandard)
                UpdatePipeListFromDB("~", CBX_SteelSection, DesignSections(nDesignSection).SizeStandard)
            Catch ex As Exception
            End Try
            EnableChannelItems(False)

        Else
            TXT_tfSP.Enabled = True
            TXT_Bfsp.Enabled = True
            TXT_kSP.Enabled = True
            GroupBox15.Enabled = False
            LabelTw.Text = "tW"
            EnableChannelItems(True)
            TXT_Bfsp.Visible = True
            D_bf.Visible = True
            LAB_D2.Visible = True
            TXT_tfSP.Visible = True
            TXT_tfLab.Visible = True
            LAB_D4.Visible = True
            TXT_kSP.Visible = True
            Label30.Visible = True
            LAB_D7.Visible = True
            TXT_CwSP.Visible = True
            LAB_Cw.Visible = True
            D_Cw.Visible = True
            TXT_rTSP.Visible = True
            LAB_D8.Visible = True
            D_rt.Visible = True
            Try
                CBX_SoldierPile1.Items.Clear()
                CBX_SteelSection.Items.Clear()
                UpdateBeamListFromDataBase(CBX_SoldierPile1, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, False, False)
                UpdateBeamListFromDataBase(CBX_SteelSection, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, False, False)
            Catch ex As Exception
            End Try

        End If

        LAB_Pipe.Visible = CHK_IsPipe.Checked

    End Sub

    ''' <summary>
    ''' Draws a plan of wall MyW into PIC_Draw, using one scale for both axes so the wall keeps its
    ''' proportions.
    ''' </summary>
    Private Sub DrawWallSectionTemp(ByRef MyW As Wall)
        Dim GR As Graphics
        Dim ppx As Double, ppy As Double, Y0 As Double
        Dim DP As Pen
        Dim MyfontS As Font
        Dim MyfontM As Font
        Dim Myfont As Font
        Dim MyPI As ProjectInformation
        Dim GS As GraphSetting

        GR = PIC_Draw.CreateGraphics
        DP = New Pen(Color.Black, 1)
        MyfontS = New Font("Verdana", 7)
        MyfontM = New Font("Verdana", 9)
        Myfont = New Font("Verdana", 11)
        Try
            MyPI.UnitSystem = GeneralInfo.UnitSystem
            ' The window spans -1.5 W to 2.5 W across and ±1.25 S up and down; e.g. W = 1 and S =
            ' 2 give x from -1.5 to 2.5 and y from -2.5 to 2.5.
            MyPI.Left = -MyW.W * 1.5
            MyPI.Right = MyW.W * 2.5
            MyPI.Top = MyW.S * 1.25
            MyPI.Bottom = -MyW.S * 1.25

            ' For plane sheeting, the vertical extent also grows to cover 1.25 times the sheet
            ' width b, converted by ConvDX.
            If MyW.WallType = 1 Then
                MyPI.Top = Max(MyPI.Top, MyW.Sheet.b * 1.25 * GeneralInfo.ConvDX)
                MyPI.Bottom = Min(MyPI.Bottom, -MyW.Sheet.b * 1.25 * GeneralInfo.ConvDX)
            End If

            GR.Clear(PIC_Draw.BackColor)
            ' Pixels per unit are found for each axis and the smaller one is kept so the whole
            ' window fits; e.g. a 400 by 300 box over a 4 by 5 window gives 100 and 60, so 60 is
            ' used.
            ppx = PIC_Draw.Width / (MyPI.Right - MyPI.Left)
            ppy = PIC_Draw.Height / (MyPI.Top - MyPI.Bottom)
            If ppy < ppx Then ppx = ppy
            Plan_Scales(GS, 0, 0, ppx, PIC_Draw.Width, PIC_Draw.Height)
            ppy = ppx * GeneralInfo.ConvDX
            ' Because MyW is passed ByRef, these lines change the stored wall's X and Y every time
            ' it is drawn.
            MyW.X = 0
            MyW.Y = -10 * MyW.S
            ' The vertical drawing offset is half the wall width, or the full width for type 4.
            Y0 = -0.5 * MyW.W
            If MyW.WallType = 4 Then Y0 = -MyW.W
            DrawPlan_WallALL(GR, MyW, GS, ppx, ppy, 0, 0, PIC_Draw.BackColor, MyPI, 0, Y0, 0, 0, False, 0, 0, MyfontM)

        Catch ex As Exception
        Finally
            ' Finally releases the Graphics, the pen and the fonts even when drawing throws.
            GR.Dispose()
            DP.Dispose()
            MyfontS.Dispose()
            MyfontM.Dispose()
            Myfont.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Invalidate, Paint, resize, move and load all redraw the selected wall straight through
    ''' DrawWallSectionTemp, and nothing is drawn while no list item is selected.
    ''' </summary>
    Private Sub MyForm_Invalidate(sender As Object, e As System.EventArgs) Handles PIC_Draw.Invalidated, Me.Invalidated
        Try
            Dim ME1 As Integer

            ME1 = LST.SelectedIndex
            If ME1 >= 0 Then DrawWallSectionTemp(MyW1(ME1))
        Catch ex As Exception
        End Try

    End Sub

    Private Sub MyForm_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PIC_Draw.Paint, Me.Paint
        Try
            Dim ME1 As Integer

            ME1 = LST.SelectedIndex
            If ME1 >= 0 Then DrawWallSectionTemp(MyW1(ME1))

        Catch ex As Exception
        End Try


    End Sub


    Private Sub Form_Rezise(sender As Object, e As System.EventArgs) Handles Me.Resize, Me.Move, MyBase.Load
        Try
            Dim ME1 As Integer

            ME1 = LST.SelectedIndex
            If ME1 >= 0 Then DrawWallSectionTemp(MyW1(ME1))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' On focus and first show, the form is invalidated and painted, then Refresh forces an
    ''' immediate repaint.
    ''' </summary>
    Private Sub GetMyFocus(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus, Me.Shown

        Dim f As PaintEventArgs
        Try
            Me.Invalidate()
            Me.InvokePaint(Me, f)
        Catch ex As Exception
        End Try

        Me.Refresh()

    End Sub

    Public Sub Me_Focused(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Enter

        Try
            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The soldier-pile group can be edited by hand only for unreinforced walls of types 0, 2, 3
    ''' and 5 while the box is checked; in every other case it is disabled.
    ''' </summary>
    Private Sub CHK_ManualEdit_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_ManualEdit.Click, CHK_ManualEdit.CheckedChanged
        Dim ME1 As Integer
        Dim EnaGB As Boolean = False

        Try
            ME1 = LST.SelectedIndex
            Select Case MyW1(ME1).WallType
                Case 0
                    If Not MyW1(ME1).UseReinforcement Then EnaGB = CHK_ManualEdit.Checked
                Case 2
                    If Not MyW1(ME1).UseReinforcement Then EnaGB = CHK_ManualEdit.Checked
                Case 3
                    If Not MyW1(ME1).UseReinforcement Then EnaGB = CHK_ManualEdit.Checked
                Case 5
                    If Not MyW1(ME1).UseReinforcement Then EnaGB = CHK_ManualEdit.Checked
            End Select
            GRB_SoldierPiles.Enabled = EnaGB

        Catch ex As Exception
        End Try

    End Sub


    Private Sub LAB_L8_Click(sender As Object, e As EventArgs) Handles LAB_L8.Click

    End Sub

    Private Sub TXT_Lb_TextChanged(sender As Object, e As EventArgs) Handles TXT_Lb.TextChanged

    End Sub

    Private Sub Label103_Click(sender As Object, e As EventArgs) Handles Label103.Click

    End Sub


    ''' <summary>
    ''' Acts only for pipe sections; the wall is updated and the pipe properties recomputed only
    ''' when the fill state differs from the wall's, so the Click, CheckedChanged and Validated
    ''' events don't recompute the same change again.
    ''' </summary>
    Private Sub CHK_FillConc_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_FillConc.Click, CHK_FillConc.CheckedChanged, CHK_FillConc.Validated
        Dim IW As Integer

        CHK_UseCover.Visible = CHK_IsPipe.Checked
        If CHK_IsPipe.Checked Then
            If MyW1(nLST).FillWConcrete <> CHK_FillConc.Checked Then
                MyW1(nLST).FillWConcrete = CHK_FillConc.Checked
                Try
                    ' Non-numeric text makes CDbl throw, and then the recalculation is skipped
                    ' while the wall's flag stays changed.
                    UpdateMyPipeProp(CDbl(TXT_Dsp.Text), CDbl(TXT_TwSP.Text), CHK_FillConc.Checked, CDbl(TXT_ConcIeffect.Text))
                Catch ex As Exception
                End Try
                GRB_PipeConcreteEffective.Visible = CHK_FillConc.Checked
                CHK_PipesIncludeConcreteCap.Visible = CHK_FillConc.Checked
            End If
        End If

        ' Materials are re-enabled in every case, because FillWConcrete decides the pipe branch of
        ' Enable_Materials.
        Enable_Materials(MyW1(nLST))


    End Sub

    ''' <summary>
    ''' Same pattern as the fill handler: for pipes, a change in the cover flag is stored on the
    ''' wall and the pipe properties are recomputed from the current text fields.
    ''' </summary>
    Private Sub CHK_UseCover_Clicked(sender As Object, e As EventArgs) Handles CHK_UseCover.Click
        Dim IW As Integer


        If CHK_IsPipe.Checked Then
            If MyW1(nLST).UseCover <> CHK_UseCover.Checked Then
                MyW1(nLST).UseCover = CHK_UseCover.Checked
                Try
                    UpdateMyPipeProp(CDbl(TXT_Dsp.Text), CDbl(TXT_TwSP.Text), CHK_FillConc.Checked, CDbl(TXT_ConcIeffect.Text))
                Catch ex As Exception
                End Try

            End If
        End If

        Enable_Materials(MyW1(nLST))

    End Sub

    ''' <summary>
    ''' Relabels the section dimension captions with the EU symbols when ShowEUdim is True; when it
    ''' is False the captions are left as they are, not reset.
    ''' </summary>
    Private Sub UpdateEUdesignations(ByRef ShowEUdim As Boolean)
        If ShowEUdim = False Then Exit Sub
        D_D.Text = "h"
        D_bf.Text = "b"
        D_Cw.Text = "Iw"
        D_Ixx.Text = "Iy"
        D_Iyy.Text = "Iz"
        D_J.Text = "It"
        D_rx.Text = "iy"
        D_ry.Text = "iz"
        D_rt.Text = "it"
        D_Sxx.Text = "Wel.y"
        D_Syy.Text = "Wel.z"
        D_Zxx.Text = "Wpl.y"
        D_Zyy.Text = "Wpl.z"
    End Sub

    ''' <summary>
    ''' Rebuilds both lagging combo boxes from the global section arrays; each clear and fill has
    ''' its own Try, so a failure with the timber array doesn't stop the concrete list from filling.
    ''' </summary>
    Public Sub UpdateLaggingLists()
        Dim I1 As Integer
        Try
            CBX_TimberLag.Items.Clear()
        Catch ex As Exception
        End Try

        Try
            For I1 = 0 To TimberLaggingSections.GetUpperBound(0)
                CBX_TimberLag.Items.Add(TimberLaggingSections(I1).Name)
            Next
        Catch ex As Exception
        End Try

        Try
            CBX_ConcLag.Items.Clear()
        Catch ex As Exception
        End Try

        Try
            For I1 = 0 To ConcreteLaggingSections.GetUpperBound(0)
                CBX_ConcLag.Items.Add(ConcreteLaggingSections(I1).MySlab.Name)
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shows wall W's lagging choice; the timber, concrete and position blocks load separately, so
    ''' an out-of-range index in one leaves the others shown.
    ''' </summary>
    Private Sub UpdateLaggingPanel(ByRef W As Wall)
        Dim ie1 As Integer

        ' LagType 0 selects timber and 1 concrete; any other value leaves the radio buttons
        ' unchanged.
        Select Case W.LagType
            Case 0
                RB_Lag_Timber.Checked = True
            Case 1
                RB_Lag_Concrete.Checked = True
        End Select


        Try
            CBX_TimberLag.Text = TimberLaggingSections(W.LagIndex_Timber).Name
            CBX_TimberLag.SelectedIndex = W.LagIndex_Timber
            RTXT_TimberLag_T.Text = CStr(TimberLaggingSections(W.LagIndex_Timber).Thick)
            CBX_Timber.SelectedIndex = TimberLaggingSections(W.LagIndex_Timber).TimberMat_Index
            CBX_Timber.Text = Timber(TimberLaggingSections(W.LagIndex_Timber).TimberMat_Index).Name
        Catch ex As Exception
        End Try

        Try
            CBX_ConcLag.Text = ConcreteLaggingSections(W.LagIndex_Conc).MySlab.Name
            CBX_ConcLag.SelectedIndex = W.LagIndex_Conc
            RTXT_ConcLag_T.Text = CStr(ConcreteLaggingSections(W.LagIndex_Conc).MySlab.D)
            RTXT_LagArch.Text = CStr(ConcreteLaggingSections(W.LagIndex_Conc).ArchAngle)
        Catch ex As Exception
        End Try

        Try
            ' LagPosition is offset by 2 to give the list index, so -2 maps to the first item and
            ' 0 to the third.
            ie1 = W.LagPosition + 2
            LST_LagPosition.Text = (LST_LagPosition.Items.Item(ie1)).ToString
            LST_LagPosition.SelectedIndex = ie1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the chosen timber section index on the selected wall and shows that section's
    ''' thickness; -1 (no selection) is ignored.
    ''' </summary>
    Private Sub CBX_TImberLag_ChangedIndex(sender As Object, e As EventArgs) Handles CBX_TimberLag.SelectedValueChanged
        Try
            If CBX_TimberLag.SelectedIndex >= 0 Then
                Dim i1 As Integer = CBX_TimberLag.SelectedIndex
                MyW1(LST.SelectedIndex).LagIndex_Timber = i1
                RTXT_TimberLag_T.Text = CStr(TimberLaggingSections(i1).Thick)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When the combo box is validated, its typed text becomes the name of the wall's current
    ''' timber section, and the list is rebuilt so the new name appears.
    ''' </summary>
    Private Sub CBX_TImberLag_SelectedValueCommitted(sender As Object, e As EventArgs) Handles CBX_TimberLag.Validated

        Try
            Dim i1 As Integer
            Dim i2 As Integer
            i1 = MyW1(LST.SelectedIndex).LagIndex_Timber
            TimberLaggingSections(i1).Name = CBX_TimberLag.Text
            ' Clearing the items drops the selection, so the saved index i1 is applied again after
            ' the rebuild.
            CBX_TimberLag.Items.Clear()
            For i2 = 0 To TimberLaggingSections.GetUpperBound(0)
                CBX_TimberLag.Items.Add(TimberLaggingSections(i2).Name)
            Next

            RTXT_TimberLag_T.Text = CStr(TimberLaggingSections(i1).Thick)
            CBX_TimberLag.SelectedIndex = i1
        Catch ex As Exception
        End Try

    End Sub

End Class
