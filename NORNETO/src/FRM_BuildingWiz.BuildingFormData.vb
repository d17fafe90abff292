' Edits one Building record in the shared MOD_Buildings.Buildings array through a modal form. The
' second constructor fills the controls from either a new default building or an existing entry,
' shows the form, and, if confirmed, copies the controls back, rebuilds the geometry and
' recalculates loads and material for every stage. UpdateMyForm and GetMyForm mirror each other
' between the Building fields and the controls, and Update_DGRact with the DGR_ACT grid carries
' the per-stage IsActive flags. BTNOk_Click sets GetVals, which the constructor reads after
' ShowDialog returns to decide whether anything is stored. UpdateUnits relabels the unit captions
' from the project's unit system.
Imports NORNETO.Mod_Math

Partial Public Class FRM_BuildingWiz
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the controls without showing the form and passes the form, the XML document and the
    ''' element to AddControlFormToXml; no building is loaded or stored on this path.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        GetVals = False
        Call InitializeComponent()
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' A negative n creates a new building, and any other n edits Buildings(n). UserCoord picks
    ''' between the given Xnb/Ynb and a default position, and nSectionCur1 picks the design section.
    ''' The dialog is shown inside this constructor, so the call blocks until the user closes it,
    ''' and the commit work runs afterwards.
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByVal UserCoord As Boolean, ByVal Xnb As Double, ByVal Ynb As Double, ByRef nSectionCur1 As Integer)

        ' GetVals starts False so that closing the dialog any way other than OK skips the commit
        ' block below.
        GetVals = False
        Call InitializeComponent()
        InitFormLocale()
        nSectionCur = nSectionCur1
        If n < 0 Then
            Dim B As Building
            Dim nBs As Integer = 0
            ' GetUpperBound on an array that is Nothing throws, so the catch gives index 0 for the
            ' first building. With three stored buildings the upper bound is 2 and nBs becomes 3,
            ' which is used only as a name suffix here.
            Try
                nBs = MOD_Buildings.Buildings.GetUpperBound(0)
                nBs = nBs + 1
            Catch ex As Exception
                nBs = 0
            End Try
            ' The ground elevation is always taken at Xnb on the section's current stage, even
            ' when the default position is used below.
            Dim z As Double = Y_SurfaceGeneral(DesignSections(nSectionCur).StageCur, Xnb, DesignSections(nSectionCur))
            If UserCoord = False Then
                ' The default position is 10 length units left of the section's first wall, at Y =
                ' 0. For a wall at X = 50, X0 becomes 40.
                Call CreateDefaultBasicBuilding(B, DesignSections(nSectionCur).MyWall(0).X - 10, 0, z, DesignSections(nSectionCur).ProjectInfo)
            Else
                Call CreateDefaultBasicBuilding(B, Xnb, Ynb, z, DesignSections(nSectionCur).ProjectInfo)
            End If
            ' Appends the future array index to the default name, so the fourth building gets its
            ' name followed by " 3".
            B.Name = B.Name + " " & nBs
            Call UpdateMyForm(B)
        Else
            ' The stored entry fills the controls, but its other fields stay as they are until
            ' GetMyForm runs after OK.
            Call UpdateMyForm(Buildings(n))
        End If
        ' Unit labels come from GeneralInfo, not from the section's ProjectInfo.
        Call UpdateUnits(GeneralInfo)
        Call Me.ShowDialog()

        ' Only BTNOk_Click sets GetVals to True, so Cancel leaves the array untouched.
        If GetVals Then
            If n < 0 Then 'Nuova funzione. Aggiungi elemento all'array buildings
                ' The index is worked out again after the dialog and becomes the slot the new
                ' building is appended to.
                Dim nBs As Integer = 0
                Try
                    nBs = MOD_Buildings.Buildings.GetUpperBound(0)
                    nBs = nBs + 1
                Catch ex As Exception
                    nBs = 0
                End Try
                ' ReDim Preserve grows the array by one and keeps all earlier buildings.
                ReDim Preserve MOD_Buildings.Buildings(nBs)
                Call GetMyForm(MOD_Buildings.Buildings(nBs))
                Dim nSt As Integer
                Try
                    ' The last stage index of the section is passed in. A failure here is only
                    ' reported, and the load calculation below still runs.
                    Call Create_RectBuilding(MOD_Buildings.Buildings(nBs), MOD_Buildings.Buildings(nBs).HasBeams, MOD_Buildings.Buildings(nBs).HasGradeBeams, False, False, DesignSections(nSectionCur).Stages.GetUpperBound(0), DesignSections(nSectionCur).ProjectInfo)
                Catch exX As Exception
                    MsgBox(exX.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR CREATING RECT BUILDING")
                End Try


                Try
                    ' Stage 0 is calculated with True and each later stage with False.
                    For nSt = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                        If nSt = 0 Then
                            Call CALC_BuildingLoads(MOD_Buildings.Buildings(nBs), nSt, True, DesignSections(nSectionCur).ProjectInfo)
                        Else
                            Call CALC_BuildingLoads(MOD_Buildings.Buildings(nBs), nSt, False, DesignSections(nSectionCur).ProjectInfo)
                        End If

                    Next

                    ' On the new-building path the material is generated once, after all stages
                    ' have been calculated.
                    Call GenerateBuildingMat(MOD_Buildings.Buildings(nBs), True)
                Catch exX As Exception
                    ' nSt in the message gives the stage the loop had reached when the exception
                    ' was thrown.
                    MsgBox(exX.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR CALCULATING BUILDING LOADS STAGE " & nSt)
                End Try

            Else 'Modifica vecchio elemento
                ' The stored entry is overwritten with the control values before it is rebuilt.
                Call GetMyForm(MOD_Buildings.Buildings(n))
                Dim nB As Integer
                Dim nSt As Integer
                Dim tmpArr() As Boolean
                Try
                    ' IsActive is saved before Create_RectBuilding and put back after it, so the
                    ' per-stage flags just read from the grid survive the rebuild.
                    Array_Copy(MOD_Buildings.Buildings(n).IsActive, tmpArr, -1)
                    nB = n
                    Call Create_RectBuilding(MOD_Buildings.Buildings(nB), MOD_Buildings.Buildings(nB).HasBeams, MOD_Buildings.Buildings(nB).HasGradeBeams, False, False, DesignSections(nSectionCur).Stages.GetUpperBound(0), DesignSections(nSectionCur).ProjectInfo)
                Catch exX As Exception
                    MsgBox(exX.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR CREATING RECT BUILDING")
                End Try
                Try
                    ' A failure to put the flags back is ignored, and whatever Create_RectBuilding
                    ' left in IsActive stays.
                    Array_Copy(tmpArr, MOD_Buildings.Buildings(nB).IsActive, -1)
                Catch ex As Exception

                End Try

                Try

                    For nSt = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                        ' Each stage's loads are reset before being recalculated, so edits replace
                        ' the earlier loads rather than adding to them.
                        Call Reset_BuildingLoads(MOD_Buildings.Buildings(n), nSt)
                        If nSt = 0 Then
                            Call CALC_BuildingLoads(MOD_Buildings.Buildings(n), nSt, True, DesignSections(nSectionCur).ProjectInfo)
                        Else
                            Call CALC_BuildingLoads(MOD_Buildings.Buildings(n), nSt, False, DesignSections(nSectionCur).ProjectInfo)
                        End If
                        ' On the edit path the material is regenerated after every stage's load
                        ' calculation.
                        Call GenerateBuildingMat(MOD_Buildings.Buildings(n), True)
                    Next


                Catch exX As Exception
                    MsgBox(exX.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR CALCULATING BUILDING LOADS STAGE " & nSt)
                End Try
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies each Building field into its control, with numbers turned into text implicitly. The
    ''' building is only read here, except that Update_DGRact can create its IsActive array.
    ''' </summary>
    Private Sub UpdateMyForm(ByRef B As Building)

        Me.TXT_Name.Text = B.Name
        Me.CHK_ShowName.Checked = B.ShowName
        Me.TXT_Xo.Text = B.X0
        Me.TXT_Yo.Text = B.Y0
        Me.TXT_GradeEL.Text = B.GradeEL
        Me.TXT_Xwidth.Text = B.Xwidth
        Me.TXT_Ywidth.Text = B.Ywidth
        Me.TXT_Theta.Text = B.THETA
        Me.TXT_nFL.Text = B.nFloors
        Me.TXT_nFLbase.Text = B.nBasement
        Me.TXT_nCOLx.Text = B.nXcol
        Me.TXT_nCOLy.Text = B.nYcol
        Me.TXT_H.Text = B.H
        Me.TXT_Hb.Text = B.Hb
        Me.TXT_BaseSlabT.Text = B.FloorTBase
        Me.TXT_FloorT.Text = B.FloorT
        Me.TXT_FloorTbas.Text = B.FloorTB
        Me.TXT_DLsup.Text = B.DL
        Me.TXT_DLbas.Text = B.DLB
        Me.TXT_LLsup.Text = B.LL
        Me.TXT_LLbas.Text = B.LLB
        Me.TXT_FootT.Text = B.FootT
        Me.TXT_FootBx.Text = B.FootBx
        Me.TXT_FootBy.Text = B.FootBy

        'BEAM
        Me.CHK_UseGradeBeams.Checked = B.HasGradeBeams
        Me.CHK_FLB_Use.Checked = B.HasBeams
        Me.TXT_FLB_A.Text = B.BeamSec.A
        Me.TXT_FLB_Bx.Text = B.BeamSec.bx
        Me.TXT_FLB_By.Text = B.BeamSec.by
        Me.TXT_FLB_DENS.Text = B.BeamDENS

        Me.TXT_GRB_A.Text = B.GradeBeam.A
        Me.TXT_GRB_Bx.Text = B.GradeBeam.bx
        Me.TXT_GRB_By.Text = B.GradeBeam.by


        'COL
        Me.TXT_ColSec_A.Text = B.ColSec.A
        Me.TXT_ColSec_Bx.Text = B.ColSec.bx
        Me.TXT_ColSec_By.Text = B.ColSec.by
        Me.TXT_ColSec_R.Text = B.ColSec.r
        Me.CHK_Col_Circ.Checked = B.ColSec.IsCircular
        Me.TXT_COL_DENS.Text = B.ColDENS

        'WALL
        Me.CHK_Walls_Basement.Checked = B.HasBasementWalls
        Me.CHK_Walls_ExteriorSup.Checked = B.HasExteriorWalls
        Me.CHK_Walls_Interior.Checked = B.HasInteriorWalls

        Me.TXT_Twall_BAS.Text = B.BasementWall.T
        Me.TXT_Twall_INT.Text = B.InteriorWall.T
        Me.TXT_Twall_SUP.Text = B.ExteriorWall.T

        Me.TXT_WB_Dens.Text = B.BasementWall.DENS
        Me.TXT_WI_Dens.Text = B.InteriorWall.DENS
        Me.TXT_WS_Dens.Text = B.ExteriorWall.DENS

        Me.TXT_WI_PerOpen.Text = B.InteriorWall.PERcentOpen
        Me.TXT_WS_PerOpen.Text = B.ExteriorWall.PERcentOpen


        Me.BTN_WB_Color.BackColor = B.BasementWall.MyColor
        Me.BTN_WS_Color.BackColor = B.ExteriorWall.MyColor
        Me.BTN_WI_Color.BackColor = B.InteriorWall.MyColor

        Me.CHK_ReliefLoad.Checked = B.IncludeReliefLoad
        Me.CHK_UseMatFoundation.Checked = B.UseBaseSlab

        ' B is passed on by reference, so when IsActive was Nothing, the array that Update_DGRact
        ' creates lands on the caller's building, including a stored entry in Buildings.
        Call Update_DGRact(B)


    End Sub
    ''' <summary>
    ''' Reverse of UpdateMyForm. Each text box is converted implicitly to the field's type, so the
    ''' values depend on what the boxes hold when OK is pressed.
    ''' </summary>
    Private Sub GetMyForm(ByRef B As Building)
        B.Name = Me.TXT_Name.Text
        B.ShowName = Me.CHK_ShowName.Checked
        B.X0 = Me.TXT_Xo.Text
        B.Y0 = Me.TXT_Yo.Text
        B.GradeEL = Me.TXT_GradeEL.Text
        B.Xwidth = Me.TXT_Xwidth.Text
        B.Ywidth = Me.TXT_Ywidth.Text
        B.THETA = Me.TXT_Theta.Text
        B.nFloors = Me.TXT_nFL.Text
        B.nBasement = Me.TXT_nFLbase.Text
        B.nXcol = Me.TXT_nCOLx.Text
        B.nYcol = Me.TXT_nCOLy.Text
        B.H = Me.TXT_H.Text
        B.Hb = Me.TXT_Hb.Text
        B.FloorTBase = Me.TXT_BaseSlabT.Text
        B.FloorT = Me.TXT_FloorT.Text
        B.FloorTB = Me.TXT_FloorTbas.Text
        B.DL = Me.TXT_DLsup.Text
        B.DLB = Me.TXT_DLbas.Text
        B.LL = TXT_LLsup.Text
        B.LLB = TXT_LLbas.Text

        ' --- BEAM
        B.HasBeams = Me.CHK_FLB_Use.Checked
        B.BeamSec.A = Me.TXT_FLB_A.Text
        B.BeamSec.bx = Me.TXT_FLB_Bx.Text
        B.BeamSec.by = Me.TXT_FLB_By.Text
        B.BeamDENS = Me.TXT_FLB_DENS.Text

        ' The footing fields are read here, between the beam and grade-beam groups, and the order
        ' of the copies does not matter.
        B.FootT = Me.TXT_FootT.Text
        B.FootBx = Me.TXT_FootBx.Text
        B.FootBy = Me.TXT_FootBy.Text

        B.GradeBeam.A = Me.TXT_GRB_A.Text
        B.GradeBeam.bx = Me.TXT_GRB_Bx.Text
        B.GradeBeam.by = Me.TXT_GRB_By.Text
        B.HasGradeBeams = Me.CHK_UseGradeBeams.Checked

        ' --- COLUMN
        B.ColSec.A = Me.TXT_ColSec_A.Text
        B.ColSec.bx = Me.TXT_ColSec_Bx.Text
        B.ColSec.by = Me.TXT_ColSec_By.Text
        B.ColSec.r = Me.TXT_ColSec_R.Text
        B.ColSec.IsCircular = Me.CHK_Col_Circ.Checked
        B.ColDENS = TXT_COL_DENS.Text

        ' --- WALLS
        B.HasBasementWalls = Me.CHK_Walls_Basement.Checked
        B.HasExteriorWalls = Me.CHK_Walls_ExteriorSup.Checked
        B.HasInteriorWalls = Me.CHK_Walls_Interior.Checked

        B.BasementWall.T = Me.TXT_Twall_BAS.Text
        B.InteriorWall.T = Me.TXT_Twall_INT.Text
        B.ExteriorWall.T = Me.TXT_Twall_SUP.Text

        B.BasementWall.DENS = Me.TXT_WB_Dens.Text
        B.InteriorWall.DENS = Me.TXT_WI_Dens.Text
        B.ExteriorWall.DENS = Me.TXT_WS_Dens.Text

        B.InteriorWall.PERcentOpen = Me.TXT_WI_PerOpen.Text
        B.ExteriorWall.PERcentOpen = Me.TXT_WS_PerOpen.Text

        B.BasementWall.MyColor = Me.BTN_WB_Color.BackColor
        B.ExteriorWall.MyColor = Me.BTN_WS_Color.BackColor
        B.InteriorWall.MyColor = Me.BTN_WI_Color.BackColor

        B.IncludeReliefLoad = CHK_ReliefLoad.Checked
        B.UseBaseSlab = CHK_UseMatFoundation.Checked

        'Update ACT
        If DGR_ACT.Enabled = True Then
            Try
                Dim nf As Integer
                ' There is one grid row per stage, so four rows give IsActive indices 0 to 3.
                Dim n As Integer = DGR_ACT.Rows.Count - 1
                If n >= 0 Then
                    ' ReDim without Preserve sets every flag to False first, so a cell that holds
                    ' neither 0 nor 1 leaves its stage inactive.
                    ReDim B.IsActive(n)
                    Dim a As Integer
                    For nf = 0 To n
                        a = DGR_ACT.Item(0, nf).Value
                        If a = 0 Then
                            B.IsActive(nf) = False
                        ElseIf a = 1 Then
                            B.IsActive(nf) = True
                        End If
                    Next
                Else
                    ' An empty grid still leaves one active entry, so IsActive is never empty
                    ' after this branch.
                    ReDim B.IsActive(0)
                    B.IsActive(0) = True
                End If

            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Only the English and International systems set the strings. Any other value leaves them
    ''' Nothing, and the labels then show empty text.
    ''' </summary>
    Private Sub UpdateUnits(ByVal MyI As ProjectInformation)
        Dim lenUnit As String
        Dim PressUnit As String
        Dim DensUnit As String
        Dim AreaUnit As String
        Select Case MyI.UnitSystem
            Case UnitSystems.ENGLISH
                PressUnit = "ksf"
                DensUnit = "kcf"
                lenUnit = "ft"
                AreaUnit = "ft^2"
            Case UnitSystems.INTERNATIONAL
                PressUnit = "kPa"
                ' Concatenates to "kN/m3".
                DensUnit = "kN" & "/" & "m3"
                lenUnit = "m"
                AreaUnit = "m^2"
        End Select
        Me.LAB_L1.Text = lenUnit
        Me.LAB_L2.Text = lenUnit
        Me.LAB_L3.Text = lenUnit
        Me.LAB_L4.Text = lenUnit
        Me.LAB_L5.Text = lenUnit
        Me.LAB_L6.Text = lenUnit
        Me.LAB_L7.Text = lenUnit
        Me.LAB_L8.Text = lenUnit
        Me.LAB_L9.Text = lenUnit
        Me.LAB_L10.Text = lenUnit
        Me.LAB_L12.Text = lenUnit
        Me.LAB_L13.Text = lenUnit
        Me.LAB_L14.Text = lenUnit
        Me.LAB_L15.Text = lenUnit
        Me.LAB_L16.Text = lenUnit
        Me.LAB_L17.Text = lenUnit
        Me.LAB_L18.Text = lenUnit
        Me.LAB_L19.Text = lenUnit
        Me.LAB_20.Text = lenUnit
        Me.LAB_L21.Text = lenUnit
        Me.LAB_L22.Text = lenUnit
        Me.LAB_L23.Text = lenUnit
        Me.LAB_L24.Text = lenUnit

        Me.LAB_S1.Text = PressUnit
        Me.LAB_S2.Text = PressUnit
        Me.LAB_S3.Text = PressUnit
        Me.LAB_S4.Text = PressUnit

        Me.LAB_A1.Text = AreaUnit
        Me.LAB_A2.Text = AreaUnit
        Me.LAB_A3.Text = AreaUnit

        Me.LAB_G1.Text = DensUnit
        Me.LAB_G2.Text = DensUnit
        Me.LAB_G3.Text = DensUnit
        Me.LAB_G4.Text = DensUnit
        Me.LAB_G5.Text = DensUnit
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with one row per stage, headed by its index, and writes 1 for an active
    ''' stage and 0 for an inactive one, which are the values GetMyForm reads back. Any exception
    ''' leaves the grid partly filled, without a message.
    ''' </summary>
    Private Sub Update_DGRact(ByRef B As Building)
        Try
            Dim nreal As Integer
            Dim nMaxSTages As Integer
            Me.DGR_ACT.Rows.Clear()


            Dim n As Integer
            Try
                ' Throws when IsActive is Nothing, and the catch below then creates it.
                n = B.IsActive.GetUpperBound(0)
            Catch ex As Exception
                ' Sizes the flags to the largest stage upper bound over all sections, with every
                ' stage active. If two sections have upper bounds 2 and 4, IsActive gets indices 0
                ' to 4 and five rows appear.
                For nreal = 0 To DesignSections.GetUpperBound(0)


                    nMaxSTages = Math.Max(DesignSections(nreal).Stages.GetUpperBound(0), nMaxSTages)
                Next

                ReDim B.IsActive(nMaxSTages)
                For nreal = 0 To nMaxSTages
                    B.IsActive(nreal) = True
                Next
                n = nMaxSTages
            End Try


            For nreal = 0 To n

                DGR_ACT.Rows.Add()
                DGR_ACT.Rows(nreal).HeaderCell.Value = nreal.ToString
                If B.IsActive(nreal) = True Then
                    DGR_ACT(0, nreal).Value = 1
                Else
                    DGR_ACT(0, nreal).Value = 0
                End If

            Next


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When the global or current-stage results exist, the user must accept losing them. Declining
    ''' exits and leaves the dialog open. Accepting clears every stage's flag in the current section
    ''' and sets GetVals.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim Response As Integer
        If IsCalculated = True Or DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur).IsCalculated Then
            Dim Msg As String
            Msg = "This action will reset current results." & vbCrLf
            Msg = Msg & "Do you want to proceed?"

            Response = MsgBox(Msg, MsgBoxStyle.OkCancel, "DEEP: Results will be lost")

            If Response = vbOK Then
                Dim nStage As Integer
                For nStage = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                    DesignSections(nSectionCur).Stages(nStage).IsCalculated = False
                    IsCalculated = False
                Next
                GetVals = True
            Else
                Exit Sub
            End If
        Else
            GetVals = True
        End If

        ' Bitmaps are refreshed and all design sections reset before the dialog is hidden, so this
        ' happens even before the constructor stores the building.
        Call UpdateBitmapsNow(DesignSections, True, 0)
        Call ResetALLDesignSections(DesignSections)

        ' Setting DialogResult ends ShowDialog in the constructor. Hide keeps the form alive so
        ' GetMyForm can still read its controls.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' GetVals stays False, so the constructor discards every edit.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The grade-beam group GRB_8 is enabled only while its checkbox is ticked.
    ''' </summary>
    Private Sub CHK_UseGradeBeams_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_UseGradeBeams.CheckedChanged
        If Me.CHK_UseGradeBeams.Checked = True Then
            Me.GRB_8.Enabled = True
        Else
            Me.GRB_8.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The dialog starts at the button's current colour. Its result is not checked, and because
    ''' Cancel does not change ColorDialog1.Color, cancelling leaves the button as it was.
    ''' </summary>
    Private Sub BTN_WB_Color_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_WB_Color.Click
        Me.ColorDialog1.Color = Me.BTN_WB_Color.BackColor
        Me.ColorDialog1.ShowDialog()
        Me.BTN_WB_Color.BackColor = Me.ColorDialog1.Color
    End Sub

    Private Sub BTN_WS_Color_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_WS_Color.Click
        Me.ColorDialog1.Color = Me.BTN_WS_Color.BackColor
        Me.ColorDialog1.ShowDialog()
        Me.BTN_WS_Color.BackColor = Me.ColorDialog1.Color
    End Sub

    Private Sub BTN_WI_Color_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_WI_Color.Click
        Me.ColorDialog1.Color = Me.BTN_WI_Color.BackColor
        Me.ColorDialog1.ShowDialog()
        Me.BTN_WI_Color.BackColor = Me.ColorDialog1.Color
    End Sub
    ''' <summary>
    ''' Empty, non-numeric and negative entries throw. The value is converted to Double, so a
    ''' negative fraction such as "-0.4" keeps its sign and is rejected.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ' sender is Object and its Text is resolved at run time, so any control passed in must
        ' have a Text property. Zero passes, since only values below 0 are rejected.
        If sender.Text.Length = 0 Then
            Throw New Exception("This is a required field")
        End If
        Dim Text As String = sender.Text
        Dim isnum As Boolean = IsNumeric(Text)
        If isnum = False Then

            Throw New Exception("Enter a numeric value")

        End If
        If isnum Then
            Dim v As Double = sender.Text
            If v < 0 Then
                Throw New Exception("Enter a positive value")

            End If
        End If
    End Sub
    ''' <summary>
    ''' An empty box is filled with "0" and accepted. Negative numbers pass, and only non-numeric
    ''' text throws.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then
            sender.Text = "0"
            Exit Sub
        End If
        Dim Text As String = sender.Text
        Dim isnum As Boolean = IsNumeric(Text)
        If isnum = False Then
            Throw New Exception("Enter a numeric value")
        End If

    End Sub

    ''' <summary>
    ''' Once one of these four boxes passes validation, the ErrorProvider1 message next to it is
    ''' cleared.
    ''' </summary>
    Private Sub TXT_X_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Xo.Validated, _
        TXT_Yo.Validated, TXT_Hb.Validated, TXT_H.Validated

        ErrorProvider1.SetError(sender, "")

    End Sub
End Class
