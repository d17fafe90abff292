Partial Module ModMain

    ''' <summary>
    ''' Beam check of a steel wall section at node i for the unbraced lengths of WallUnbraced (all
    ''' factors 1, as in Redesign_SoldierPileWall).
    ''' </summary>
    Private Function WallSteelBeamCheck(ByRef LuX() As Double, ByRef Lb() As Double, ByRef LuY() As Double, ByVal i As Integer) As MOD_SteelBeams.Beam_Check
        Dim cK As MOD_SteelBeams.Beam_Check
        cK.Kx = 1
        cK.Ky = 1
        cK.CmX = 1
        cK.CmY = 1
        cK.Cb = 1
        cK.AnA = 90
        cK.AnB = 0
        cK.IncludeWeight = False
        cK.Lx = LuX(i)
        cK.Ly = LuY(i)
        cK.Lb = Lb(i)
        Return cK
    End Function

    ''' <summary>
    ''' MultL/MultR of stage MyN at every node of a steel wall whose section is the beam BM, times
    ''' nMembers: allowable (or ultimate, by the wall steel code) moment under the axial load MyP(i).
    ''' Nodes flagged DoNotUseBaseWall keep their values.
    ''' </summary>
    Private Sub SteelWall_Mcapacity(ByVal MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByRef SP() As Support, ByRef MyP() As Double,
                                    ByRef MyU As Integer, ByRef Windex As Integer, ByRef DS As MOD_DesignSections.DesignSection,
                                    ByVal BM As MOD_SteelBeams.SteelBeam, ByVal nMembers As Double)
        Dim LuX() As Double, Lb() As Double, LuY() As Double, LbBasic As Double
        Dim i As Integer, M As Double, P As Double
        Dim cK As MOD_SteelBeams.Beam_Check
        WallUnbraced(MyN, MyW, ST, SP, LuX, Lb, LuY, LbBasic, Windex)
        For i = 0 To MyW.Nd
            If MyW.DoNotUseBaseWall(i, MyN) = True Then Continue For
            cK = WallSteelBeamCheck(LuX, Lb, LuY, i)
            ' The axial load counts only when the stage uses wall axial loads (as in
            ' Mcapacity_SlurryWall).
            P = 0
            If DS.Stages(MyN).UseWallAxial AndAlso MyP IsNot Nothing AndAlso i <= MyP.GetUpperBound(0) Then P = MyP(i) / nMembers
            M = MOD_SteelBeams.Mall_SteelBeam(BM, SteelCodes(DS.MySteelCode), cK, P, MyU, 0, 0) * nMembers
            ' A steel section has the same capacity on both faces.
            MyW.MultL(i, MyN) = M
            MyW.MultR(i, MyN) = M
        Next
    End Sub

    ''' <summary>
    ''' Soldier pile wall with steel beams (no reinforced concrete): moment capacity of the beam.
    ''' </summary>
    Sub SPWALL_Mcapacity(ByVal MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByRef SP() As Support, ByRef MyP() As Double,
                         ByRef MyU As Integer, ByRef Windex As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        SteelWall_Mcapacity(MyN, MyW, ST, SP, MyP, MyU, Windex, DS, MyW.Beam, 1)
    End Sub

    ''' <summary>
    ''' Sheet pile wall: the sheet section over the wall spacing as an equivalent beam
    ''' (Transfer_Sheet_To_Beam, as in Optimize_Sheet_Pile).
    ''' </summary>
    Sub SHEETWALL_Mcapacity(ByVal MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByRef SP() As Support, ByRef MyP() As Double,
                            ByRef MyU As Integer, ByRef Windex As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        Dim TempBeam As MOD_SteelBeams.SteelBeam
        MOD_SheetPiles.Transfer_Sheet_To_Beam(MyW.Sheet, TempBeam, MyW.Esteel, MyW.FySteel, MyU, MyW.S)
        SteelWall_Mcapacity(MyN, MyW, ST, SP, MyP, MyU, Windex, DS, TempBeam, 1)
    End Sub

    ''' <summary>
    ''' Soldier piles of double I-beams or double channels, and permanent pipes, with the concrete
    ''' not counted: capacity of the steel members (two members for the double sections).
    ''' </summary>
    Sub SPTC_WALL_Mcapacity(ByVal MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByRef SP() As Support, ByRef MyP() As Double,
                            ByRef MyU As Integer, ByRef Windex As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        Dim nMembers As Double = 1
        If MyW.WallType = MOD_PileShapes.HSdbl_ibeam Or MyW.WallType = MOD_PileShapes.HSdbl_channel Or MyW.UseDoubleChannel Then nMembers = 2
        SteelWall_Mcapacity(MyN, MyW, ST, SP, MyP, MyU, Windex, DS, MyW.Beam, nMembers)
    End Sub

End Module
