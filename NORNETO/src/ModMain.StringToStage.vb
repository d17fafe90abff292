' Rebuilds one Stage record from delimited text. Reading starts at index nST of e, and the
' function returns the index just past the last field it consumed. Each field is the text up to
' the next DIVS or line break, and the cursor moves past that text and its delimiter. MyVER
' decides which groups of fields the text holds. Each group an older file lacks gets default
' values instead, some taken from DS, the unit settings or the tieback list. Nothing in the text
' names a field, so the text must list the fields in exactly the order of the statements below.
Imports NORNETO.MOD_DesignSections

Partial Module ModMain
    ''' <summary>
    ''' S is filled in place. Any field this version neither reads nor defaults keeps whatever S
    ''' held before the call. DS supplies wall elevations only for versions that lack the pressure
    ''' tables, and DIVS is the separator between fields on the same line.
    ''' </summary>
    Public Function StringToStage(ByRef e As String, ByVal nST As Integer, ByRef S As Stage, ByVal MyVER As Double, ByRef DIVS As String, ByRef DS As DesignSection) As Integer
        Dim s1 As String
        Dim I As Integer
        ' nx0 is the last valid index of the whole text e, not of this stage. Every GetTextToChar
        ' call gets it as its search limit, and it never changes.
        Dim nx0 As Object = e.Length - 1
        ' nx is the running cursor; after each field it must point at the first character of the
        ' next field. A field ending in DIVS steps the length plus 1, so DIVS is expected to be
        ' one character. A field ending in a line break steps the length plus 2 for CR and LF.
        ' Example: at nx = 100, reading "0.3" followed by the separator leaves nx at 104.
        Dim nx As Integer = nST
        ' From 8.02 the record opens with the name on its own line, followed by a line holding
        ' Drive_FHWA and mClay. Older texts lack both lines, so the Else branch gives a blank
        ' name, a clay value of 0.3 and FHWA off.
        If MyVER >= 8.02 Then
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.Name = s1
            nx += s1.Length + 2

            ' Token text goes straight into typed fields through Visual Basic's implicit
            ' conversion. Text that does not convert to the field's type throws
            ' InvalidCastException and ends the read.
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.Drive_FHWA = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.mClay = s1
            nx += s1.Length + 2
        Else
            S.Name = " "
            S.mClay = 0.3
            S.Drive_FHWA = False
        End If
        ' This applies to read and default values alike: a stored 0 or any negative value ends up
        ' as 0.3.
        If S.mClay <= 0 Then S.mClay = 0.3
        ' From here the cursor advances by the length of the field's value turned back into text
        ' with ToString, not by the raw token. The cursor therefore only lands on the next field
        ' when the stored text already has that rendered form. If a numeric token rendered one
        ' character shorter, for example, nx would stop one character early.
        S.Converge = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Converge.ToString
        nx += s1.Length + 1

        S.UseConventional = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.UseConventional.ToString
        nx += s1.Length + 1

        S.UseSprings = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.UseSprings.ToString
        nx += s1.Length + 1

        S.UseFE = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.UseFE.ToString
        nx += s1.Length + 1

        S.Drive_Ka = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Drive_Ka.ToString
        nx += s1.Length + 1

        S.Drive_Ko = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Drive_Ko.ToString
        nx += s1.Length + 1

        S.Drive_Peck = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Drive_Peck.ToString
        nx += s1.Length + 1

        S.Drive_KaTrapezoid = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Drive_KaTrapezoid.ToString
        nx += s1.Length + 1

        S.Drive_Ka_Mult = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Drive_Ka_Mult.ToString
        nx += s1.Length + 1

        S.Drive_Ka_Htri = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Drive_Ka_Htri.ToString
        nx += s1.Length + 1

        S.Resist_Ko = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Resist_Ko.ToString
        nx += s1.Length + 1

        S.Resist_Kp = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Resist_Kp.ToString
        nx += s1.Length + 1

        S.Resist_Ko_Custom = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Resist_Ko_Custom.ToString
        nx += s1.Length + 1

        S.Resist_Ko_M = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Resist_Ko_M.ToString
        nx += s1.Length + 1

        S.Resist_KpMult = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Resist_KpMult.ToString
        nx += s1.Length + 1

        S.Resist_KpDIV = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Resist_KpDIV.ToString
        nx += s1.Length + 1

        S.UseWallFRA = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.UseWallFRA.ToString
        nx += s1.Length + 1

        S.UseWallFRP = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.UseWallFRP.ToString
        nx += s1.Length + 1

        S.FreeEarth = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.FreeEarth.ToString
        nx += s1.Length + 1

        S.FixedEarth = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.FixedEarth.ToString
        nx += s1.Length + 1

        S.Multi_Auto = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Multi_Auto.ToString
        nx += s1.Length + 1

        S.Multi_Fixed = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Multi_Fixed.ToString
        nx += s1.Length + 1

        S.Mutli_PreviousDx = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.Mutli_PreviousDx.ToString
        nx += s1.Length + 1

        S.UseWallAxial = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.UseWallAxial.ToString
        nx += s1.Length + 1

        S.UseWallFS = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.UseWallFS.ToString
        nx += s1.Length + 1

        S.FS_STR_Wall = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.FS_STR_Wall.ToString
        nx += s1.Length + 1

        'PAS ROT
        If MyVER > 2 Then
            ' These two flags are read only when MyVER is strictly above 2, unlike the >= tests
            ' elsewhere. Older texts go straight on to the later fields, and the two flags keep
            ' their previous values.
            S.Use_FS_PAS = GetTextToChar(e, nx, nx0, DIVS, True)
            s1 = S.Use_FS_PAS.ToString
            nx += s1.Length + 1

            S.Use_FS_ROT = GetTextToChar(e, nx, nx0, DIVS, True)
            s1 = S.Use_FS_ROT.ToString
            nx += s1.Length + 1
        End If

        If MyVER >= 5.1 Then
            ' The embed flag sits between the rotation flag and HasFailed, and only from 5.1 on.
            S.Use_FS_Embed = GetTextToChar(e, nx, nx0, DIVS, True)
            s1 = S.Use_FS_Embed.ToString
            nx += s1.Length + 1
        End If

        ' HasFailed, ReqToe and FlowNetIsCalculated close the first long line. The line break
        ' after FlowNetIsCalculated is why that step is 2.
        S.HasFailed = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.HasFailed.ToString
        nx += s1.Length + 1

        S.ReqToe = GetTextToChar(e, nx, nx0, DIVS, True)
        s1 = S.ReqToe.ToString
        nx += s1.Length + 1

        S.FlowNetIsCalculated = GetTextToChar(e, nx, nx0, vbCrLf, True)
        s1 = S.FlowNetIsCalculated.ToString
        nx += s1.Length + 2

        ' From 4 on, a short line holds the bottom height for the Ka triangle and the
        ' force-distribution option.
        If MyVER >= 4 Then
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.Drive_Ka_HtriBot = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.Multi_DistributeF = s1
            nx += s1.Length + 2
        End If

        ' Start and end dates are stored as OLE Automation day numbers and rebuilt with
        ' Date.FromOADate. Overlap and duration complete that line, and UseCost sits on a line of
        ' its own.
        If MyVER >= 4.1 Then
            Dim D As Double
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            ' The text is converted to a Double first. Date.FromOADate throws ArgumentException
            ' for a number outside its accepted range.
            D = s1
            Dim DT As Date = Date.FromOADate(D)
            S.Stage_StartDate = DT
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            D = s1
            DT = Date.FromOADate(D)
            S.Stage_EndDate = DT
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.Stage_Overlap = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.Stage_Duration = s1
            nx += s1.Length + 2

            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.UseCost = s1
            nx += s1.Length + 2
        End If

        ' Six earthquake values share one line from 4.3 on, with EQ_Use last before the line
        ' break.
        If MyVER >= 4.3 Then
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.EQ_ax = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.EQ_ay = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.EQ_CodeIndex = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.EQ_Method = s1
            nx += s1.Length + 1
            ' A stored method code of 1 is replaced by 5 right after reading; every other code is
            ' kept as read.
            If S.EQ_Method = 1 Then S.EQ_Method = 5

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.EQ_B = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.EQ_Use = s1
            nx += s1.Length + 2

        End If

        ' The 5.12 line is read before the 5.11 line, so their order in the text follows these
        ' statements, not the version numbers. A 5.11 text therefore has the Clough/basal line but
        ' no Hexc line.
        If MyVER >= 5.12 Then
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.EQ_Hexc = s1
            nx += s1.Length + 2
        End If

        If MyVER >= 5.11 Then
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.Clough_Calculate = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.Calculate_BasalFS = s1
            nx += s1.Length + 2
        End If

        Dim II2 As Integer
        ' Each surface list starts with a line holding the highest index, followed by that many
        ' plus one lines of X, separator, Y. Example: a stored 2 reads points 0, 1 and 2. A stored
        ' -1 gives an empty array and no loop passes.
        II2 = GetTextToChar(e, nx, nx0, vbCrLf, True)
        s1 = II2.ToString
        nx += s1.Length + 2

        ' ReDim Preserve keeps existing entries that still fit, but the loop below overwrites
        ' every slot anyway.
        ReDim Preserve S.SurfaceL(II2)
        For I = 0 To II2
            S.SurfaceL(I).X = GetTextToChar(e, nx, nx0, DIVS, True)
            s1 = S.SurfaceL(I).X.ToString
            nx += s1.Length + 1

            S.SurfaceL(I).Y = GetTextToChar(e, nx, nx0, vbCrLf, True)
            s1 = S.SurfaceL(I).Y.ToString
            nx += s1.Length + 2
        Next I
        ' The right-side list uses the same layout as the left one and follows it directly.
        II2 = GetTextToChar(e, nx, nx0, vbCrLf, True)
        s1 = II2.ToString
        nx += s1.Length + 2

        ReDim Preserve S.SurfaceR(II2)
        For I = 0 To II2
            S.SurfaceR(I).X = GetTextToChar(e, nx, nx0, DIVS, True)
            s1 = S.SurfaceR(I).X.ToString
            nx += s1.Length + 1

            S.SurfaceR(I).Y = GetTextToChar(e, nx, nx0, vbCrLf, True)
            s1 = S.SurfaceR(I).Y.ToString
            nx += s1.Length + 2
        Next I
        ' From 4.2 on, a line of its own holds the auto-schedule flag.
        If MyVER >= 4.2 Then
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.UseAutoSchedule = s1
            nx += s1.Length + 2
        End If

        ' From 4.5 on, two lines follow: three two-step values, then three below-subgrade driving
        ' options.
        If MyVER >= 4.5 Then
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.Drive_TwoStep_Rect = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.Drive_TwoStep_RM1 = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.Drive_TwoStep_RM2 = s1
            nx += s1.Length + 2

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.Drive_Custom = s1
            nx += s1.Length + 1
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.Drive_ForceKaBelowSubgrade = s1
            nx += s1.Length + 1
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.Drive_Zero_BelowSubgrade = s1
            nx += s1.Length + 2
        End If

        If MyVER >= 4.6 Then
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            ' The pressure table uses the same layout as the surface lists: highest index, then Y
            ' and P pairs, one per line.
            II2 = s1
            nx += s1.Length + 2

            ReDim Preserve S.DR_PRESS.Y(II2)
            ReDim Preserve S.DR_PRESS.P(II2)


            For I = 0 To II2
                s1 = GetTextToChar(e, nx, nx0, DIVS, True)
                S.DR_PRESS.Y(I) = s1
                nx += s1.Length + 1

                s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
                S.DR_PRESS.P(I) = s1
                nx += s1.Length + 2

            Next I
        Else
            ' Texts older than 4.6 get two elevations from the first wall: its top and its top
            ' minus L. With Top 10 and L 12, for example, Y becomes 10 and -2. The P values are
            ' resized with Preserve and are not set here. DS.MyWall must hold element 0 for this
            ' branch.
            ReDim Preserve S.DR_PRESS.Y(1)
            ReDim Preserve S.DR_PRESS.P(1)

            S.DR_PRESS.Y(0) = DS.MyWall(0).Top
            S.DR_PRESS.Y(1) = DS.MyWall(0).Top - DS.MyWall(0).L
        End If


        If MyVER >= 6 Then
            ' From 6 on, a line of its own holds the undrained-analysis flag.
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.UndrainedAnalysis = s1
            nx += s1.Length + 2
        End If

        If MyVER >= 6.12 Then
            ' Three soil-code fields share one line from 6.12 on.
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.SoilCode_Use = s1
            nx += s1.Length + 1
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.SoilCode_Index = s1
            nx += s1.Length + 1
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.SoilCode_Case = s1
            nx += s1.Length + 2
        End If

        ' Clough_Factors is read before the 7.01 settlement group, and a separator, not a line
        ' break, follows it. From 8.0741 on it therefore shares a line with SETTL_Calc. For
        ' versions from 7.01 up to just below 8.0741 it is neither read nor defaulted and keeps
        ' its prior value.
        If MyVER >= 8.0741 Then
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.Clough_Factors = s1
            nx += s1.Length + 1
        End If


        If MyVER >= 7.01 Then
            ' Six settlement values share one line from 7.01 on.
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.SETTL_Calc = s1
            nx += s1.Length + 1
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.SETTL_DcminF = s1
            nx += s1.Length + 1
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.SETTL_DsF = s1
            nx += s1.Length + 1
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.SETTL_nD = s1
            nx += s1.Length + 1
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.SETTL_iFP = s1
            nx += s1.Length + 1
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.SETTL_Spring_Clough = s1
            nx += s1.Length + 2
        Else
            ' Texts older than 7.01 get fixed settlement defaults, and Clough_Factors is switched
            ' off too.
            S.SETTL_Calc = True
            S.SETTL_DcminF = 0.35
            S.SETTL_DsF = 1.35
            S.SETTL_nD = 20
            S.SETTL_iFP = 4.5
            S.SETTL_Spring_Clough = False
            S.Clough_Factors = False
        End If

        ' For versions up to 8.072, the settlement settings are reset to the defaults even after
        ' being read from the text; the read above has still moved nx past them. Only versions
        ' above 8.072 keep the stored values.
        If MyVER <= 8.072 Then
            S.SETTL_Calc = True
            S.SETTL_DcminF = 0.35
            S.SETTL_DsF = 1.35
            S.SETTL_nD = 20
            S.SETTL_iFP = 4.5
            S.SETTL_Spring_Clough = False
        End If

        ' From 9.055 on, a line of its own holds the permanent-supports flag; earlier versions get
        ' False.
        If MyVER >= 9.055 Then
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.SETTL_SupportsArePermanent = s1
            nx += s1.Length + 2
        Else
            S.SETTL_SupportsArePermanent = False
        End If

        If MyVER >= 7.01 Then
            ' The left and right pressure tables follow the same layout as DR_PRESS. Texts below
            ' 7.01 get the same two wall elevations, which again need DS.MyWall(0).
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            II2 = s1
            nx += s1.Length + 2

            ReDim Preserve S.UPRESSL.Y(II2)
            ReDim Preserve S.UPRESSL.P(II2)


            For I = 0 To II2
                s1 = GetTextToChar(e, nx, nx0, DIVS, True)
                S.UPRESSL.Y(I) = s1
                nx += s1.Length + 1

                s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
                S.UPRESSL.P(I) = s1
                nx += s1.Length + 2

            Next I
        Else
            ReDim Preserve S.UPRESSL.Y(1)
            ReDim Preserve S.UPRESSL.P(1)

            S.UPRESSL.Y(0) = DS.MyWall(0).Top
            S.UPRESSL.Y(1) = DS.MyWall(0).Top - DS.MyWall(0).L
        End If




        If MyVER >= 7.01 Then
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            II2 = s1
            nx += s1.Length + 2

            ReDim Preserve S.UPRESSR.Y(II2)
            ReDim Preserve S.UPRESSR.P(II2)


            For I = 0 To II2
                s1 = GetTextToChar(e, nx, nx0, DIVS, True)
                S.UPRESSR.Y(I) = s1
                nx += s1.Length + 1

                s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
                S.UPRESSR.P(I) = s1
                nx += s1.Length + 2

            Next I
        Else
            ReDim Preserve S.UPRESSR.Y(1)
            ReDim Preserve S.UPRESSR.P(1)

            S.UPRESSR.Y(0) = DS.MyWall(0).Top
            S.UPRESSR.Y(1) = DS.MyWall(0).Top - DS.MyWall(0).L
        End If

        If MyVER >= 7.02 Then
            ' Five more earthquake values share one line from 7.02 on; older texts get zero for
            ' all of them.
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.EQ_Ru = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.EQ_Ubot = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.EQ_Utop = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.EQ_Zbot = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.EQ_Ztop = s1
            nx += s1.Length + 2
        Else
            S.EQ_Ru = 0 : S.EQ_Ubot = 0 : S.EQ_Utop = 0 : S.EQ_Zbot = 0 : S.EQ_Ztop = 0
        End If
        If MyVER >= 7.03 Then
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.STRIP_UseParatie = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.STRIP_BETA = s1
            nx += s1.Length + 2
        Else
            S.STRIP_UseParatie = False : S.STRIP_BETA = 45
        End If

        Dim IM As Integer
        ' Before 7.1 there is a single code entry set True, multiple codes are off, and
        ' Mult_CodesIsIncluded is not resized. From 7.1 on, the text holds the flag and the
        ' highest index IM, then IM+1 lines. Each of those lines goes into both arrays.
        If MyVER < 7.1 Then
            S.UseMultipleCodes = False

            ReDim S.Mult_Codes(0)
            S.Mult_Codes(0) = True


        Else

            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.UseMultipleCodes = s1
            nx += s1.Length + 1

            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            IM = s1
            nx += s1.Length + 2

            ' ReDim without Preserve discards the earlier code lists, so only the entries read
            ' here remain.
            ReDim S.Mult_Codes(IM)
            ReDim S.Mult_CodesIsIncluded(IM)
            For I = 0 To IM
                s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
                S.Mult_Codes(I) = s1
                S.Mult_CodesIsIncluded(I) = s1
                nx += s1.Length + 2
            Next I
            ' With exactly one code entry and that entry False, the multiple-code flag is turned
            ' off even if the text set it.
            If IM = 0 And S.UseMultipleCodes Then
                If S.Mult_Codes(0) = False Then S.UseMultipleCodes = False
            End If
        End If
        ' When Enable2008Parameters is off, these three options are cleared whatever the text
        ' held.
        If Not Enable2008Parameters Then
            S.SETTL_Calc = False : S.Clough_Factors = False : S.UseMultipleCodes = False
        End If

        If MyVER >= 8.064 Then
            ' From 8.064 on, the elastic-load mode is read from a line of its own; earlier
            ' versions start from 2.
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.mElasticLoads = s1
            nx += s1.Length + 2
        Else
            S.mElasticLoads = 2
        End If
        If S.mElasticLoads <= 0 Then S.mElasticLoads = 2

        If MyVER >= 8.092 Then
            ' From 8.092 on, one line holds the cut flag and the cut elevation; earlier versions
            ' get False and 0.
            s1 = GetTextToChar(e, nx, nx0, DIVS, True)
            S.Use_Zcut = s1
            nx += s1.Length + 1
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.Zcut = s1
            nx += s1.Length + 2
        Else
            S.Use_Zcut = False
            S.Zcut = 0
        End If


        If MyVER >= 8.093 Then
            ' From 8.093 on, a line of its own holds the Lancellotta flag; earlier versions get
            ' False.
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.Resist_UseLancellotta = s1
            nx += s1.Length + 2
        Else
            S.Resist_UseLancellotta = False
        End If

        If MyVER >= 8.095 Then
            ' Two single-field lines come first. After them, fields are cut with e.IndexOf and
            ' Substring instead of GetTextToChar. The cursor then advances by the raw token
            ' length, so stored text need not match ToString. The search is not limited by nx0. A
            ' missing delimiter makes IndexOf return -1, and the negative length makes Substring
            ' throw ArgumentOutOfRangeException.
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.EQ_UseCodeAx = s1
            nx += s1.Length + 2
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.Resist_CaquotEquation = s1
            nx += s1.Length + 2

            I = e.IndexOf(DIVS, nx)
            ' The field runs from nx up to the separator, so its length is I - nx. With nx = 200
            ' and the separator at 204, the field is 4 characters and nx moves to 205.
            s1 = e.Substring(nx, I - nx)
            S.EQ_AutoDisplacement = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_aHbase = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_S = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_R = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_Gamma = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_kH = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_Kv_UH = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_Kv_DH = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_ZS = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_DXallowDes = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_VmaxByAmax = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_aMax = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_Tc = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_Fo = s1
            nx += s1.Length + 1

            ' This line of fifteen earthquake fields, from AutoDisplacement to vMax, ends at its
            ' line break.
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_vMax = s1
            nx += s1.Length + 2

        Else
            ' Older texts get neutral values: factors S, R and Gamma are 1, and the other numbers
            ' are 0.
            S.EQ_UseCodeAx = False
            S.Resist_CaquotEquation = False
            S.EQ_AutoDisplacement = False
            S.EQ_aHbase = 0
            S.EQ_S = 1
            S.EQ_R = 1
            S.EQ_Gamma = 1
            S.EQ_kH = 0
            S.EQ_Kv_UH = 0
            S.EQ_Kv_DH = 0
            S.EQ_ZS = 0 : S.EQ_DXallowDes = 0
            S.EQ_VmaxByAmax = 0
            S.EQ_aMax = 0
            S.EQ_Tc = 0
            S.EQ_Fo = 0 : S.EQ_vMax = 0

        End If
        ' Texts below 8.096 also reset EQ_CodeIndex to 0, even when the 4.3 group read it, and
        ' their soil type is "None".
        If MyVER >= 8.096 Then
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_SoilType = s1
            nx += s1.Length + 2
        Else
            S.EQ_CodeIndex = 0
            S.EQ_SoilType = "None"
        End If
        ' From 8.097 on, a line of its own holds EQ_St; earlier versions get 1.
        If MyVER >= 8.097 Then
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_St = s1
            nx += s1.Length + 2
        Else
            S.EQ_St = 1
        End If
        ' From 8.103 on, a line of its own holds the net water-force option; earlier versions
        ' default it to True.
        If MyVER >= 8.103 Then
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.UseNetWaterForceMethod = s1
            nx += s1.Length + 2
        Else
            S.UseNetWaterForceMethod = True
        End If
        ' From 8.104 on, a line of its own holds the 50 percent stiffness limit; earlier versions
        ' default it to True.
        If MyVER >= 8.104 Then
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.Use50PerCentLimitStiffProfiles = s1
            nx += s1.Length + 2
        Else
            S.Use50PerCentLimitStiffProfiles = True
        End If


        If MyVER >= 8.107 Then
            ' From 8.107 on, two lines follow: five rigid-wall and ITA values, then the
            ' wall-inertia flag, the custom-height flag and the height. The default height is 1.
            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_WallIsRigid = s1
            nx += s1.Length + 1
            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_Rmethod = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_ITA_alpha = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_ITA_beta = s1
            nx += s1.Length + 1

            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_ITA_Us = s1
            nx += s1.Length + 2

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_UseWallInertia = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_UseCustomHwall = s1
            nx += s1.Length + 1

            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_Hwall = s1
            nx += s1.Length + 2

        Else
            S.EQ_WallIsRigid = False
            S.EQ_Rmethod = 0
            S.EQ_ITA_alpha = 0 : S.EQ_ITA_beta = 0 : S.EQ_ITA_Us = 0
            S.EQ_UseWallInertia = False
            S.EQ_UseCustomHwall = False
            S.EQ_Hwall = 1

        End If
        If MyVER >= 8.109 Then
            ' From 8.109 on, a line of its own holds the report flag; earlier versions default it
            ' to True.
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.IncludeInReport = s1
            nx += s1.Length + 2
        Else
            S.IncludeInReport = True
        End If
        If MyVER >= 8.112 Then
            ' From 8.112 on, one line holds the geotechnical tieback flag and its factor; the
            ' default factor is 2.
            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.Use_UserTiebackGEOFS = s1
            nx += s1.Length + 1

            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.FS_TiebackGEO = s1
            nx += s1.Length + 2
        Else
            S.Use_UserTiebackGEOFS = False : S.FS_TiebackGEO = 2
        End If

        If MyVER >= 8.123 Then
            ' From 8.123 on, one line holds two passive-pressure flags and the maximum pressure.
            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.UseElasticityRigidityEquations = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.UseMaxPassivePressure = s1
            nx += s1.Length + 1

            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.PassiveMaxPressure = s1
            nx += s1.Length + 2

        Else
            S.UseElasticityRigidityEquations = False
            S.UseMaxPassivePressure = False

            ' The default maximum is 3 for unit system 1. Any other system starts at 150 and is
            ' scaled by the ratio of UnitConvert(1).S to the entry at index UnitSystem - 1. If
            ' that scaling throws, the plain 150 is kept.
            If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then
                S.PassiveMaxPressure = 3
            Else
                S.PassiveMaxPressure = 150
                Try
                    S.PassiveMaxPressure *=
                    (UnitConvert(1).S / UnitConvert(MODprojectInfo.GeneralInfo.UnitSystem - 1).S)
                Catch ex As Exception
                    S.PassiveMaxPressure = 150
                End Try
            End If
        End If

        If MyVER >= 8.124 Then
            ' From 8.124 on, a line of its own holds EQ_kFlag; earlier versions get -1.
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.EQ_kFlag = s1
            nx += s1.Length + 2
        Else
            S.EQ_kFlag = -1
        End If


        If MyVER >= 8.129 Then
            ' This field is read with GetTextToChar again.
            s1 = GetTextToChar(e, nx, nx0, vbCrLf, True)
            S.PARATIE_UseConventionalFS = s1
            nx += s1.Length + 2
        Else
            S.PARATIE_UseConventionalFS = False
        End If

        ' The flag is always False on return, whatever the text held, but the read above is still
        ' needed to move nx past its line.
        S.PARATIE_UseConventionalFS = False

        If MyVER >= 8.135 Then

            ' From 8.135 on, three settlement ratios share one line; the defaults are 1, 0.85 and
            ' 1.1.
            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.SETTL_RAT_CANT = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.SETTL_RAT_SUP_INPLACE = s1
            nx += s1.Length + 1

            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.SETTL_RAT_SUP_REMOVED = s1
            nx += s1.Length + 2
        Else
            S.SETTL_RAT_CANT = 1
            S.SETTL_RAT_SUP_INPLACE = 0.85
            S.SETTL_RAT_SUP_REMOVED = 1.1
        End If

        If MyVER >= 8.138 Then
            ' From 8.138 on, a line of its own holds the long-term flag; earlier versions get
            ' False.
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.UseLongTermConditions = s1
            nx += s1.Length + 2
        Else
            S.UseLongTermConditions = False
        End If

        If MyVER >= 8.139 Then
            ' From 8.139 on, a line of its own holds the Caquot flag; earlier versions get False.
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.Resist_UseCaquot = s1
            nx += s1.Length + 2
        Else
            S.Resist_UseCaquot = False
        End If


        If MyVER >= 8.143 Then
            ' From 8.143 on, a line of its own holds the wedge-optimization flag; earlier versions
            ' default it to True.
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.UseWedgeOptimization = s1
            nx += s1.Length + 2
        Else
            S.UseWedgeOptimization = True
        End If

        If MyVER >= 8.145 Then
            ' From 8.145 on, one line holds the two wall Ka/Kp C flags; earlier versions get False
            ' for both.
            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.UseWallKaC = s1
            nx += s1.Length + 1

            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.UseWallKpC = s1
            nx += s1.Length + 2
        Else
            S.UseWallKaC = False
            S.UseWallKpC = False
        End If

        If S.STRIP_BETA = 0 Then S.STRIP_BETA = 45


        ' Both fixes apply to versions up to and including 8.145. Even a text that read
        ' STRIP_UseParatie as False at 7.03 or later ends with True.
        If S.mElasticLoads = 2 And MyVER <= 8.145 Then S.mElasticLoads = 1
        If MyVER <= 8.145 Then S.STRIP_UseParatie = True

        If MyVER >= 8.163 Then
            ' From 8.163 on, eight wedge values share one line; older texts get ranges of 0.75 to
            ' 1.25 with steps of 0.25.
            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.Wedge_ForceACT = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.Wedge_ForcePAS = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.Wedge_ACT_DX = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.Wedge_ACTmax = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.Wedge_ACTmin = s1
            nx += s1.Length + 1
            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.Wedge_PAS_DX = s1
            nx += s1.Length + 1

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.Wedge_PASmax = s1
            nx += s1.Length + 1

            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.Wedge_PASmin = s1
            nx += s1.Length + 2
        Else
            S.Wedge_ForceACT = False
            S.Wedge_ForcePAS = False

            S.Wedge_ACT_DX = 0.25
            S.Wedge_ACTmax = 1.25
            S.Wedge_ACTmin = 0.75
            S.Wedge_PAS_DX = 0.25
            S.Wedge_PASmax = 1.25
            S.Wedge_PASmin = 0.75
        End If

        If MyVER >= 8.164 Then
            ' From 8.164 on, a line of its own holds the center water-level flag; earlier versions
            ' get False.
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.UseDifferentCenterWaterEL = s1
            nx += s1.Length + 2
        Else
            S.UseDifferentCenterWaterEL = False
        End If

        If MyVER >= 8.175 Then
            ' From 8.175 on, a line of its own holds the intermediate-slopes flag; earlier
            ' versions get False.
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.OptionStoreIntermediateSlopes = s1
            nx += s1.Length + 2
        Else
            S.OptionStoreIntermediateSlopes = False
        End If
        ' AnalyzeSlopeStability is never read here. It is only cleared for versions below 8.168
        ' and otherwise keeps its prior value.
        If MyVER < 8.168 Then S.AnalyzeSlopeStability = False

        If MyVER >= 8.187 Then
            ' From 8.187 on, a line of its own holds the clay wall-friction flag; earlier versions
            ' get False.
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.IncludeWallFrictionForClays = s1
            nx += s1.Length + 2
        Else
            S.IncludeWallFrictionForClays = False

        End If
        If MyVER >= 8.19 Then
            ' From 8.19 on, one line holds the slope type and the suggested minimum factor; the
            ' defaults are 0 and -1.
            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.SlopeCharacterize = s1
            nx += s1.Length + 1
            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.FSslopeMinSuggested = s1
            nx += s1.Length + 2
        Else
            S.SlopeCharacterize = 0
            S.FSslopeMinSuggested = -1
        End If

        If MyVER >= 9.05 Then
            ' From 9.05 on, one line holds the structural tieback flag and its factor. Older texts
            ' copy the factor from Tiebacks(0), so that list must hold element 0.
            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.Use_UserTiebackSTRFS = s1
            nx += s1.Length + 1

            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.FS_TiebackSTR = s1
            nx += s1.Length + 2
        Else
            S.Use_UserTiebackSTRFS = False : S.FS_TiebackSTR = Tiebacks(0).AllSTR
        End If


        ' The test is inclusive, so a 9.051 text has the structural tieback line but not this one.
        ' AxialGeoIsCalculated is reset only for these older texts and is otherwise left as it
        ' was.
        If MyVER <= 9.051 Then
            S.Calculate_AxialGEO = False
            S.AxialGeoIsCalculated = False
            S.UseSimpleSpanMoments = False
        Else

            I = e.IndexOf(DIVS, nx)
            s1 = e.Substring(nx, I - nx)
            S.Calculate_AxialGEO = s1
            nx += s1.Length + 1

            I = e.IndexOf(vbCrLf, nx)
            s1 = e.Substring(nx, I - nx)
            S.UseSimpleSpanMoments = s1
            nx += s1.Length + 2
        End If

        ' nx now points just past the line break of the last field read, where the next record in
        ' e begins.
        Return nx
    End Function

End Module
