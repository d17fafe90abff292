' Draws text labels that describe one stage's analysis assumptions onto a graph's Graphics
' surface, and decides whether result axes should be shown. Each Draw_ routine creates a black
' brush and builds a multi-line string from Stage, soil-code, design-section or groundwater
' fields. It positions the string relative to the caller's Xloc, draws it and then disposes the
' brush. Draw_SeismicAccel right-aligns its block to the left of Xloc. Draw_ClassicalAssumptions
' lays out up to three blocks left to right, moving X by each drawn block's measured width plus a
' 10-pixel gap.
Partial Module ModMain

    ''' <summary>
    ''' Returns True only when both stage MyN and the whole design section are calculated and at
    ''' least one DrawRes flag among indices 0–4, 6–10, 28 or 29 is set. Flag 5 and flags 11–27
    ''' never affect the result. DrawRes must reach index 29 whenever none of the earlier flags is
    ''' set.
    ''' </summary>
    Public Function ResultAxesDisplayed(ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef DrawRes() As Boolean) As Boolean
        Dim Result As Boolean = False
        ' VB's Or does not short-circuit, so DS.Stages(MyN) is indexed even when DS.IsCalculated
        ' is False, and MyN must be a valid stage index.
        If Not DS.Stages(MyN).IsCalculated Or Not DS.IsCalculated Then
            Result = False
        Else
            Dim i As Integer
            For i = 0 To 4
                If DrawRes(i) Then
                    Return True
                End If
            Next
            For i = 6 To 10
                If DrawRes(i) Then
                    Return True
                End If
            Next
            If DrawRes(28) Then
                Result = True
            ElseIf DrawRes(29) Then
                Result = True
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Builds a two-line label: the method on top, 20 px above the accelerations line at Yo-40. The
    ''' left edge is X = Xloc - W - 50, where W is the wider measured line. For example, with
    ''' Xloc=800 and widths 150 and 210, X = 800-210-50 = 540.
    ''' </summary>
    Public Sub Draw_SeismicAccel(ByRef g As Graphics, MyN As Integer, ByRef ST As Stage, MyG As MODgraphs.GraphSetting, Xo As Double, Yo As Double, ByRef Xloc As Integer, ByRef MyFont As Font)
        Dim X, Y As Integer
        Dim MyBrush As New SolidBrush(Color.Black)
        X = Xloc
        Y = CInt(Yo - 40)
        Dim TxtAccel As String, TxtMethod As String = Nothing
        ' For EQ_Method values outside 0–4, TxtMethod stays Nothing. VB string comparison treats
        ' Nothing as equal to "", so the method line is neither measured nor drawn.
        Select Case ST.EQ_Method
            Case 0
                TxtMethod = "EQ. Semirigid B= " & Math.Round(ST.EQ_B, 3)
                ' For the semirigid and Richards-Shi methods, the label also states which height
                ' the pressures are based on.
                If ST.EQ_Hexc Then
                    TxtMethod &= ", from Hexc"
                Else
                    TxtMethod &= ", from Hwall"
                End If
            Case 1
                TxtMethod = "EQ. Richards-Shi (Mod. Mononobe)"
                If ST.EQ_Hexc Then
                    TxtMethod &= ", from Hexc"
                Else
                    TxtMethod &= ", from Hwall"
                End If
            Case 2
                TxtMethod = "EQ. Building Code"
            Case 3
                TxtMethod = "EQ. User pressures"
            Case 4
                TxtMethod = "EQ. Wood EC7"
        End Select
        ' Both accelerations are rounded to 3 decimals and shown as multiples of g. EQ_ay is
        ' printed under the label aZ.
        TxtAccel = "aX= " & Math.Round(ST.EQ_ax, 3) & "g, aZ= " & Math.Round(ST.EQ_ay, 3) & "g"
        Dim W As Integer = g.MeasureString(TxtAccel, MyFont).ToSize().Width
        If TxtMethod <> "" Then W = Math.Max(W, g.MeasureString(TxtMethod, MyFont).ToSize().Width)
        X = X - W - 50
        g.DrawString(TxtAccel, MyFont, MyBrush, X, Y)
        If TxtMethod <> "" Then g.DrawString(TxtMethod, MyFont, MyBrush, X, Y - 20)
        MyBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the selected soil code's partial factors as five lines, but only when SoilCode_Use is
    ''' set and both indices are non-negative. The indices' upper bounds are not checked here.
    ''' </summary>
    Public Sub Draw_SoilCode(ByRef g As Graphics, MyN As Integer, ByRef ST As Stage, MyG As MODgraphs.GraphSetting, Xo As Double, Yloc As Double, ByRef Xloc As Integer, ByRef AllignFromRightB As Boolean, ByRef MyFont As Font)
        Dim X, Y As Integer
        Dim MyBrush As New SolidBrush(Color.Black)
        X = Xloc
        Y = CInt(Yloc)
        Dim Txt As String
        Dim CodeIndex As Integer = ST.SoilCode_Index
        Dim CodeCase As Integer = ST.SoilCode_Case
        If ST.SoilCode_Use And CodeIndex >= 0 And CodeCase >= 0 Then
            Txt = MOD_SoilCodes.SoilCodes(CodeIndex).Name & ", Case: " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).Name & vbCrLf
            ' Right alignment does not measure the text. It estimates 6 px per character of the
            ' first line only, including its two-character vbCrLf. For example, 40 characters give
            ' X = Xloc - 240 - 10.
            If AllignFromRightB Then
                Dim TxtWidth As Integer = Txt.Length * 6
                X = X - TxtWidth - 10
            End If
            ' Factor lines are appended after the alignment shift, so their length never moves the
            ' block.
            Txt = Txt & "Soil 'M': FS(tanFR)= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_Fr & ", FS c'= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_C & ", FS Su= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_Su & vbCrLf
            Txt = Txt & "gStab= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_gSTAB & ", gDstab= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_gDSTAB & ", FSres= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_RES & ", FSdriveE= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_DriveEarth & vbCrLf
            Txt = Txt & "Actions 'A': Temp= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_LV & ", Perm= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_LP & ", EQ= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_EQ & vbCrLf
            Txt = Txt & "Water: FS_Drive= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_WaterDR & ", FS_Res= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_WaterRES & ", HYDgDstab = " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_HYDgDST & ", HYDgStab = " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_HYDgSTAB & vbCrLf
            Txt = Txt & "Supports 'R': Temp= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_ANCH_T & ", Perm= " & MOD_SoilCodes.SoilCodes(CodeIndex).S(CodeCase).F_ANCH_P & vbCrLf
            g.DrawString(Txt, MyFont, MyBrush, X, Y)
        End If
        MyBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the classical block (if UseConventional), then the nonlinear springs block (if
    ''' UseSprings), then the groundwater block. The three share one row at Y, and Sz carries the
    ''' last drawn block's width into the next block's X.
    ''' </summary>
    Public Sub Draw_ClassicalAssumptions(ByRef g As Graphics, ByRef MyN As Integer, ByRef ST As Stage, ByRef MyG As MODgraphs.GraphSetting, Xo As Double, Yloc As Double, ByRef Xloc As Integer, ByRef GWT As MODwater.GroundWater, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyFont As Font)
        Dim X, Y As Integer
        Dim MyBrush As New SolidBrush(Color.Black)
        X = Xloc
        Y = CInt(Yloc)
        Dim Txt As String = Nothing, TxtResist As String = Nothing, TxtHeader As String
        Dim Xnew As Integer
        Dim Sz As SizeF = Nothing
        Dim TxtDrive2 As String = Nothing, TxtResist2 As String = Nothing
        If ST.UseConventional Then
            TxtHeader = "Classic Assumptions: "
            ' Drainage modes 0, 1 and 2 add a suffix to the header. Other values leave the bare
            ' header.
            Select Case ST.UndrainedAnalysis
                Case 0
                    TxtHeader &= "-Drained"
                Case 1
                    TxtHeader &= "-Undrained"
                Case 2
                    TxtHeader &= "-Undr par."
            End Select
            TxtHeader &= vbCrLf
            ' Drive flags are tested in a fixed order, and each one overwrites Txt. If several are
            ' set, the last in this sequence wins, with Drive_Custom highest. If none is set, Txt
            ' stays Nothing and "Drive: " prints with nothing after it.
            If ST.Drive_Ka Then Txt = "Ka"
            If ST.Drive_KaTrapezoid Then
                Txt = "Ka-Trap"
                Txt = Txt & ", Km= " & Math.Round(ST.Drive_Ka_Mult, 3)
                Txt = Txt & ", Htr(%)= " & Math.Round(ST.Drive_Ka_Htri, 0) & "/" & Math.Round(ST.Drive_Ka_HtriBot, 0)
            End If
            If ST.Drive_FHWA Then
                Txt = "FHWA"
                Txt = Txt & ", Km= " & Math.Round(ST.Drive_Ka_Mult, 3)
                Txt = Txt & ", m= " & Math.Round(ST.mClay, 3)
            End If
            If ST.Drive_Ko Then Txt = "Ko"
            If ST.Drive_Peck Then
                Txt = "Peck 1969"
                Txt = Txt & ", m= " & Math.Round(ST.mClay, 3)
            End If
            If ST.Drive_TwoStep_Rect Then
                Txt = "2 Step Rect"
                Txt = Txt & ", RM1= " & Math.Round(ST.Drive_TwoStep_RM1, 3) & "x H"
                Txt = Txt & ", RM2= " & Math.Round(ST.Drive_TwoStep_RM2, 3) & "x H"
            End If
            If ST.Drive_Custom Then Txt = "User Def."
            ' The Coulomb wall-friction note is appended after the method choice, so it combines
            ' with any method.
            If ST.UseWallFRA Then Txt &= ", + d-Coul"
            ' The second wall reads DS.StagesR(MyN) and uses the same precedence as the first
            ' wall.
            If DS.UseRightWall Then
                If DS.StagesR(MyN).Drive_Ka Then TxtDrive2 = "Ka"
                If DS.StagesR(MyN).Drive_KaTrapezoid Then
                    TxtDrive2 = "Ka-Trap"
                    TxtDrive2 = TxtDrive2 & ", Km= " & Math.Round(DS.StagesR(MyN).Drive_Ka_Mult, 3)
                    TxtDrive2 = TxtDrive2 & ", Htr(%)= " & Math.Round(DS.StagesR(MyN).Drive_Ka_Htri, 0) & "/" & Math.Round(DS.StagesR(MyN).Drive_Ka_HtriBot, 0)
                End If
                If DS.StagesR(MyN).Drive_FHWA Then
                    TxtDrive2 = "FHWA"
                    TxtDrive2 = TxtDrive2 & ", Km= " & Math.Round(DS.StagesR(MyN).Drive_Ka_Mult, 3)
                    TxtDrive2 = TxtDrive2 & ", m= " & Math.Round(DS.StagesR(MyN).mClay, 3)
                End If
                If DS.StagesR(MyN).Drive_Ko Then TxtDrive2 = "Ko"
                If DS.StagesR(MyN).Drive_Peck Then
                    TxtDrive2 = "Peck 1969"
                    TxtDrive2 = TxtDrive2 & ", m= " & Math.Round(DS.StagesR(MyN).mClay, 3)
                End If
                If DS.StagesR(MyN).Drive_TwoStep_Rect Then
                    TxtDrive2 = "2 Step Rect"
                    TxtDrive2 = TxtDrive2 & ", RM1= " & Math.Round(DS.StagesR(MyN).Drive_TwoStep_RM1, 3) & "x H"
                    TxtDrive2 = TxtDrive2 & ", RM2= " & Math.Round(DS.StagesR(MyN).Drive_TwoStep_RM2, 3) & "x H"
                End If
                If DS.StagesR(MyN).Drive_Custom Then TxtDrive2 = "User Def."
                If DS.StagesR(MyN).UseWallFRA Then TxtDrive2 &= ", + d-Coul"
            End If
            Txt = TxtHeader & "Drive: " & Txt
            ' TxtDrive2 is only Nothing or non-empty text, so the second-wall part appears only
            ' when a right-wall drive flag produced text.
            If TxtDrive2 <> "" Then Txt = Txt & ", 2nd Wall: " & TxtDrive2
            Txt &= vbCrLf
            ' Resist precedence is KpMult over Kp over Ko_Custom over Ko. Kp/ shows the divisor
            ' applied to Kp, and Ko x shows the multiplier applied to Ko.
            If ST.Resist_Ko Then TxtResist = "Ko"
            If ST.Resist_Ko_Custom Then TxtResist = "Ko x " & Math.Round(ST.Resist_Ko_M, 3)
            If ST.Resist_Kp Then TxtResist = "Kp"
            If ST.Resist_KpMult Then TxtResist = "Kp/" & Math.Round(ST.Resist_KpDIV, 3)
            If ST.UseWallFRP Then
                TxtResist &= ",+ d"
                ' Caquot takes precedence over Lancellotta, and Coulomb is the fallback when wall
                ' friction is used.
                If ST.Resist_UseCaquot Then
                    TxtResist &= "-Caquot"
                ElseIf ST.Resist_UseLancellotta Then
                    TxtResist &= "-Lancellotta"
                Else
                    TxtResist &= "-Coul."
                End If
            End If
            If DS.UseRightWall Then
                If DS.StagesR(MyN).Resist_Ko Then TxtResist2 = "Ko"
                If DS.StagesR(MyN).Resist_Ko_Custom Then TxtResist2 = "Ko x " & Math.Round(DS.StagesR(MyN).Resist_Ko_M, 3)
                If DS.StagesR(MyN).Resist_Kp Then TxtResist2 = "Kp"
                If DS.StagesR(MyN).Resist_KpMult Then TxtResist2 = "Kp/" & Math.Round(DS.StagesR(MyN).Resist_KpDIV, 3)
                If DS.StagesR(MyN).UseWallFRP Then
                    TxtResist2 = TxtResist2 & ",+ d"
                    If DS.StagesR(MyN).Resist_UseCaquot Then
                        TxtResist2 &= "-Caquot"
                    ElseIf DS.StagesR(MyN).Resist_UseLancellotta Then
                        TxtResist2 &= "-Lancellotta"
                    Else
                        TxtResist2 &= "-Coul."
                    End If
                End If
            End If
            Txt = Txt & "Resist: " & TxtResist
            If TxtResist2 <> "" Then Txt = Txt & ", 2nd Wall: " & TxtResist2
            Txt &= vbCrLf
            g.DrawString(Txt, MyFont, MyBrush, X, Y)
            ' The measured width plus a 10-pixel gap is kept in Sz so the next block starts to the
            ' right of this one.
            Sz = g.MeasureString(Txt, MyFont)
            Sz.Width = Sz.Width + 10.0F
        End If
        ' The nonlinear block always shows Ka and Kp unless Drive_Custom is set. Wall-friction
        ' suffixes appear only when EnableWallFrictionAdjust is true. Custom drive suppresses the
        ' drive friction note.
        If ST.UseSprings Then
            ' X is computed from Xloc, not from the current X. If the classical block was not
            ' drawn, Sz is still zero-sized and the block starts at Xloc.
            Xnew = CInt(Xloc + Sz.Width)
            X = Xnew
            Txt = ""
            TxtResist = ""
            TxtHeader = ""
            TxtHeader = "NL Assumptions: "
            Select Case ST.UndrainedAnalysis
                Case 0
                    TxtHeader &= "-Drained"
                Case 1
                    TxtHeader &= "-Undrained"
                Case 2
                    TxtHeader &= "-Undr par."
            End Select
            TxtHeader &= vbCrLf
            Txt = "Ka"
            If ST.Drive_Custom Then Txt = "User Def."
            If EnableWallFrictionAdjust Then
                If ST.UseWallFRA And Not ST.Drive_Custom Then Txt &= ", + d-Coul"
            End If
            Txt = TxtHeader & "Drive: " & Txt
            Txt &= vbCrLf
            TxtResist = "Kp"
            If EnableWallFrictionAdjust Then
                If ST.UseWallFRP Then
                    TxtResist &= ",+ d"
                    If ST.Resist_UseCaquot Then
                        TxtResist &= "-Caquot"
                    ElseIf ST.Resist_UseLancellotta Then
                        TxtResist &= "-Lancellotta"
                    Else
                        TxtResist &= "-Coul."
                    End If
                End If
            End If
            Txt = Txt & "Resist: " & TxtResist & vbCrLf
            g.DrawString(Txt, MyFont, MyBrush, X, Y)
            Sz = g.MeasureString(Txt, MyFont)
            Sz.Width = Sz.Width + 10.0F
        End If
        ' The water block follows whichever block was drawn last. For example, with Xloc=100, a
        ' 300-wide classical block and a 200-wide nonlinear block, the nonlinear block starts at
        ' 410 and the water block at 410+210=620. If neither block was drawn, it starts at Xloc.
        X = CInt(X + Sz.Width)
        ' The water unit weight is rounded to 3 decimals and followed by the project's unit label.
        Txt = "Water g= " & Math.Round(GWT.g, 3) & " " & MyI.UnitDS & vbCrLf
        Txt &= "Mode: "
        ' The groundwater mode is read per stage, and TxtResist is reused to hold its name.
        Select Case GWT.Mode(MyN)
            Case 1
                TxtResist = "Hydrostatic"
            Case 2
                TxtResist = "Simple flow"
            Case 3
                TxtResist = "Full flow"
            Case 4
                TxtResist = "User-Tab"
        End Select
        Txt = Txt & TxtResist & vbCrLf
        ' EL_L comes from GWT.Z and EL_R from GWT.Zexc for stage MyN. TxtHeader is reused to hold
        ' this line.
        TxtHeader = "EL_L= " & Math.Round(GWT.Z(MyN), 3) & " EL_R= " & Math.Round(GWT.Zexc(MyN), 3)
        Txt &= TxtHeader
        g.DrawString(Txt, MyFont, MyBrush, X, Y)
        MyBrush.Dispose()
    End Sub
End Module
