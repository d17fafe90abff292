' Appends the settings of one Stage to the string e as text: values that share a line are
' separated by DIVS and each line ends with vbCrLf. Some fields are written only when MyVER is at
' or above a threshold, so the line layout depends on the version passed in. Arrays are written as
' their upper bound followed by one pair per line. For the three pressure profiles, a missing or
' empty array is replaced inside S by a single point at DS.MyWall(0).Top, so the routine changes S
' as well as reading it. Any change to field order or to a version test changes the text layout.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Imports DevExpress.XtraPrinting.Native.WebClientUIControl
Imports DevExpress.XtraPrintingLinks
Imports DevExpress.XtraReports.UI
Imports System.Math

Partial Module ModMain
    ''' <summary>
    ''' e is ByRef and only ever grows by concatenation. S is ByRef because the routine may rewrite
    ''' Name, the pressure arrays, EQ_SoilType and SlopeSur. DS is read only for the wall top used
    ''' by the pressure fallbacks.
    ''' </summary>
    Sub StageToString(ByRef e As String, ByRef S As Stage, ByRef DIVS As String, ByRef DS As MOD_DesignSections.DesignSection, ByVal MyVER As Double)
        ' MAX1 is reused for every array and holds an upper bound, not a count.
        Dim MAX1, K As Integer

        'StartDate, note we need to convert everything into double format.
        If MyVER >= 8.02 Then
            ' Turns an empty name into a single space so the name line is never blank; the change
            ' is kept in S.
            If S.Name = "" Then
                S.Name = " "
            End If
            e = e & S.Name & vbCrLf
            e = e & S.Drive_FHWA & DIVS & S.mClay & vbCrLf
        End If

        ' With Option Strict Off, flags and numbers are turned into text by implicit conversion as
        ' they are concatenated.
        e = e & S.Converge & DIVS
        e = e & S.UseConventional & DIVS
        e = e & S.UseSprings & DIVS
        e = e & S.UseFE & DIVS
        e = e & S.Drive_Ka & DIVS
        e = e & S.Drive_Ko & DIVS
        e = e & S.Drive_Peck & DIVS
        e = e & S.Drive_KaTrapezoid & DIVS
        e = e & S.Drive_Ka_Mult & DIVS
        e = e & S.Drive_Ka_Htri & DIVS


        e = e & S.Resist_Ko & DIVS
        e = e & S.Resist_Kp & DIVS
        e = e & S.Resist_Ko_Custom & DIVS
        e = e & S.Resist_Ko_M & DIVS
        e = e & S.Resist_KpMult & DIVS
        e = e & S.Resist_KpDIV & DIVS
        e = e & S.UseWallFRA & DIVS
        e = e & S.UseWallFRP & DIVS
        e = e & S.FreeEarth & DIVS
        e = e & S.FixedEarth & DIVS
        e = e & S.Multi_Auto & DIVS
        e = e & S.Multi_Fixed & DIVS
        e = e & S.Mutli_PreviousDx & DIVS
        e = e & S.UseWallAxial & DIVS
        e = e & S.UseWallFS & DIVS
        e = e & S.FS_STR_Wall & DIVS
        e = e & S.Use_FS_PAS & DIVS
        e = e & S.Use_FS_ROT & DIVS
        e = e & S.Use_FS_Embed & DIVS
        e = e & S.HasFailed & DIVS
        e = e & S.ReqToe & DIVS
        e = e & S.FlowNetIsCalculated & vbCrLf
        ' This closes the second line of fields; the line above ended with FlowNetIsCalculated.
        e = e & S.Drive_Ka_HtriBot & DIVS & S.Multi_DistributeF & vbCrLf

        ' Both dates are written as OLE Automation doubles, in line with the note about converting
        ' everything into double format.
        e = e & S.Stage_StartDate.ToOADate & DIVS _
              & S.Stage_EndDate.ToOADate & DIVS _
              & S.Stage_Overlap & DIVS _
              & S.Stage_Duration & vbCrLf

        e = e & S.UseCost & vbCrLf


        e = e & S.EQ_ax & DIVS
        e = e & S.EQ_ay & DIVS
        e = e & S.EQ_CodeIndex & DIVS
        e = e & S.EQ_Method & DIVS
        e = e & S.EQ_B & DIVS
        e = e & S.EQ_Use & vbCrLf
        e = e & S.EQ_Hexc & vbCrLf

        e = e & S.Clough_Calculate & DIVS
        e = e & S.Calculate_BasalFS & vbCrLf


        ' The upper bound is written before the points. Three points write 2, then three X/Y
        ' lines. SurfaceL must already be allocated, since no handler surrounds this call.
        MAX1 = S.SurfaceL.GetUpperBound(0)
        e = e & MAX1 & vbCrLf
        For K = 0 To MAX1
            e = e & S.SurfaceL(K).X & DIVS & S.SurfaceL(K).Y & vbCrLf
        Next
        'same for right

        MAX1 = S.SurfaceR.GetUpperBound(0)
        e = e & MAX1 & vbCrLf
        For K = 0 To MAX1
            e = e & S.SurfaceR(K).X & DIVS & S.SurfaceR(K).Y & vbCrLf
        Next


        e = e & S.UseAutoSchedule & vbCrLf

        e = e & S.Drive_TwoStep_Rect & DIVS & S.Drive_TwoStep_RM1 & DIVS & S.Drive_TwoStep_RM2 & vbCrLf
        e = e & S.Drive_Custom & DIVS & S.Drive_ForceKaBelowSubgrade & DIVS & S.Drive_Zero_BelowSubgrade & vbCrLf

        Try
            ' A Nothing Y array throws here, and the Catch sends control to the single-point
            ' fallback. An empty Y array (upper bound -1) goes to the same fallback.
            MAX1 = S.DR_PRESS.Y.GetUpperBound(0)
            If MAX1 < 0 Then GoTo ErrorHand123
            ' Grows P to Y's length so the loop cannot index past P. The new entries take the
            ' element type's default value.
            If S.DR_PRESS.P Is Nothing OrElse S.DR_PRESS.P.GetUpperBound(0) < MAX1 Then ReDim Preserve S.DR_PRESS.P(MAX1)
            e = e & MAX1 & vbCrLf
            For K = 0 To MAX1
                e = e & S.DR_PRESS.Y(K) & DIVS & S.DR_PRESS.P(K) & vbCrLf
            Next
        Catch ex As Exception
            GoTo ErrorHand123
        End Try
        ' Jumps past the fallback once the profile has been written normally.
        GoTo JustSkip

ErrorHand123:
        'insure that the existing y-y elevation is in the EL array. Must be done 
        'after edits take place to insure this.
        ReDim Preserve S.DR_PRESS.Y(0)
        ' The fallback reduces Y to one element, or creates it, and sets that element to the top
        ' of the first wall. It then writes upper bound 0 and one Y/P line.
        S.DR_PRESS.Y(0) = DS.MyWall(0).Top

        ' ReDim Preserve keeps any existing P(0), so the single written pressure can be an old
        ' value rather than zero.
        ReDim Preserve S.DR_PRESS.P(0)
        MAX1 = 0
        e = e & MAX1 & vbCrLf
        e = e & S.DR_PRESS.Y(0) & DIVS & S.DR_PRESS.P(0) & vbCrLf
JustSkip:

        e = e & S.UndrainedAnalysis & vbCrLf
        e = e & S.SoilCode_Use & DIVS & S.SoilCode_Index & DIVS & S.SoilCode_Case & vbCrLf
        ' Clough_Factors is prefixed to the settlement line only from 8.0741, so the position of
        ' every later field on that line depends on the version.
        If MyVER >= 8.0741 Then e = e & S.Clough_Factors & DIVS

        e = e & S.SETTL_Calc & DIVS
        e = e & S.SETTL_DcminF & DIVS
        e = e & S.SETTL_DsF & DIVS
        e = e & S.SETTL_nD & DIVS
        e = e & S.SETTL_iFP & DIVS

        e = e & S.SETTL_Spring_Clough & vbCrLf
        ' From 9.055 one more line is added after the settlement line.
        If MyVER >= 9.055 Then
            e = e & S.SETTL_SupportsArePermanent & vbCrLf
        End If


        'UPRESSL and UPRESSR

        Try
            ' Unlike DR_PRESS, P is not padded here. A P shorter than Y raises an exception inside
            ' the loop, and control goes to the fallback.
            MAX1 = S.UPRESSL.Y.GetUpperBound(0)
            If MAX1 < 0 Then GoTo ErrorHand232
            e = e & MAX1 & vbCrLf
            For K = 0 To MAX1
                e = e & S.UPRESSL.Y(K) & DIVS & S.UPRESSL.P(K) & vbCrLf
            Next
        Catch ex As Exception
            GoTo ErrorHand232
        End Try
        GoTo ExitOut
ErrorHand232:
        'insure that the existing y-y elevation is in the EL array. Must be done 
        'after edits take place to insure this.
        ReDim Preserve S.UPRESSL.Y(0)
        ' Same fallback as for DR_PRESS, applied to the left profile.
        S.UPRESSL.Y(0) = DS.MyWall(0).Top

        ReDim Preserve S.UPRESSL.P(0)
        MAX1 = 0
        e = e & MAX1 & vbCrLf
        e = e & S.UPRESSL.Y(0) & DIVS & S.UPRESSL.P(0) & vbCrLf
ExitOut:

        Try
            ' The right profile repeats the left-profile logic with its own labels, so each
            ' profile falls back on its own.
            MAX1 = S.UPRESSR.Y.GetUpperBound(0)
            If MAX1 < 0 Then GoTo ErrorHand232X
            e = e & MAX1 & vbCrLf
            For K = 0 To MAX1
                e = e & S.UPRESSR.Y(K) & DIVS & S.UPRESSR.P(K) & vbCrLf
            Next
        Catch ex As Exception
            GoTo ErrorHand232X
        End Try
        GoTo ExitOutX
ErrorHand232X:
        'insure that the existing y-y elevation is in the EL array. Must be done 
        'after edits take place to insure this.
        ReDim Preserve S.UPRESSR.Y(0)
        ' Same fallback again, applied to the right profile.
        S.UPRESSR.Y(0) = DS.MyWall(0).Top

        ReDim Preserve S.UPRESSR.P(0)
        MAX1 = 0
        e = e & MAX1 & vbCrLf
        e = e & S.UPRESSR.Y(0) & DIVS & S.UPRESSR.P(0) & vbCrLf
ExitOutX:


        ' Five values on one line, written for every version.
        e = e & S.EQ_Ru & DIVS
        e = e & S.EQ_Ubot & DIVS
        e = e & S.EQ_Utop & DIVS
        e = e & S.EQ_Zbot & DIVS
        e = e & S.EQ_Ztop & vbCrLf

        e = e & S.STRIP_UseParatie & DIVS
        e = e & S.STRIP_BETA & vbCrLf


        ' The upper bound shares a line with UseMultipleCodes, and one code follows per line.
        ' Mult_Codes must be allocated.
        MAX1 = S.Mult_Codes.GetUpperBound(0)
        e = e & S.UseMultipleCodes & DIVS & MAX1 & vbCrLf
        For K = 0 To MAX1
            e = e & S.Mult_Codes(K) & vbCrLf
        Next

        ' From here the version-gated fields follow in ascending threshold order. Each block
        ' writes nothing for versions below its threshold.
        If MyVER >= 8.064 Then e = e & S.mElasticLoads & vbCrLf

        If MyVER >= 8.092 Then
            e = e & S.Use_Zcut & DIVS & S.Zcut & vbCrLf 'Add a minimum toe elevation
        End If

        If MyVER >= 8.093 Then
            e = e & S.Resist_UseLancellotta & vbCrLf    'Flag to use Lancellotta equation
        End If
        If MyVER >= 8.095 Then
            e = e & S.EQ_UseCodeAx & vbCrLf             'Flag to use use code acceleration coefficient instead of ax
            e = e & S.Resist_CaquotEquation & vbCrLf    'Code Choice for Caquot Equation Kp
            ' This line and the next fourteen fields form a single DIVS-separated line that ends
            ' at EQ_vMax.
            e = e & S.EQ_AutoDisplacement & DIVS        'Parameters to customize Code Accelerogram
            e = e & S.EQ_aHbase & DIVS
            e = e & S.EQ_S & DIVS
            e = e & S.EQ_R & DIVS
            e = e & S.EQ_Gamma & DIVS
            e = e & S.EQ_kH & DIVS
            e = e & S.EQ_Kv_UH & DIVS
            e = e & S.EQ_Kv_DH & DIVS
            e = e & S.EQ_ZS & DIVS
            e = e & S.EQ_DXallowDes & DIVS             'Parameters for Veletsos Differential displacement accelerogram
            e = e & S.EQ_VmaxByAmax & DIVS
            e = e & S.EQ_aMax & DIVS
            e = e & S.EQ_Tc & DIVS
            e = e & S.EQ_Fo & DIVS
            e = e & S.EQ_vMax & vbCrLf
        End If

        If MyVER >= 8.096 Then
            ' An empty soil type is stored back into S as "None" before being written, so this
            ' line is never empty.
            If S.EQ_SoilType = "" Then S.EQ_SoilType = "None"
            e = e & S.EQ_SoilType & vbCrLf              'Soil Code Acceleration coefficient code choice
        End If
        If MyVER >= 8.097 Then
            e = e & S.EQ_St & vbCrLf                    'Flag for Ta-Extended "st" method
        End If

        If MyVER >= 8.103 Then
            e = e & S.UseNetWaterForceMethod & vbCrLf
        End If

        If MyVER >= 8.104 Then
            e = e & S.Use50PerCentLimitStiffProfiles & vbCrLf
        End If

        If MyVER >= 8.107 Then
            ' Two lines are written: five values, then three.
            e = e & S.EQ_WallIsRigid & DIVS
            e = e & S.EQ_Rmethod & DIVS
            e = e & S.EQ_ITA_alpha & DIVS
            e = e & S.EQ_ITA_beta & DIVS
            e = e & S.EQ_ITA_Us & vbCrLf
            e = e & S.EQ_UseWallInertia & DIVS
            e = e & S.EQ_UseCustomHwall & DIVS
            e = e & S.EQ_Hwall & vbCrLf
        End If
        If MyVER >= 8.109 Then
            e = e & S.IncludeInReport & vbCrLf
        End If

        If MyVER >= 8.112 Then
            e = e & S.Use_UserTiebackGEOFS & DIVS & S.FS_TiebackGEO & vbCrLf
        End If
        If MyVER >= 8.123 Then
            e = e & S.UseElasticityRigidityEquations & DIVS & S.UseMaxPassivePressure & DIVS & S.PassiveMaxPressure & vbCrLf
        End If
        If MyVER >= 8.124 Then
            e = e & S.EQ_kFlag & vbCrLf
        End If
        If MyVER >= 8.129 Then
            e = e & S.PARATIE_UseConventionalFS & vbCrLf
        End If

        If MyVER >= 8.135 Then
            e = e & S.SETTL_RAT_CANT & DIVS & S.SETTL_RAT_SUP_INPLACE & DIVS & S.SETTL_RAT_SUP_REMOVED & vbCrLf
        End If
        If MyVER >= 8.138 Then
            e = e & S.UseLongTermConditions & vbCrLf
        End If
        If MyVER >= 8.139 Then
            e = e & S.Resist_UseCaquot & vbCrLf
        End If
        If MyVER >= 8.142 Then
            e = e & S.UseWedgeOptimization & vbCrLf
        End If
        If MyVER >= 8.145 Then
            e = e & S.UseWallKaC & DIVS & S.UseWallKpC & vbCrLf
        End If
        If MyVER >= 8.163 Then
            ' Eight wedge values on one line.
            e = e & S.Wedge_ForceACT & DIVS & S.Wedge_ForcePAS & DIVS & S.Wedge_ACT_DX & DIVS _
                  & S.Wedge_ACTmax & DIVS & S.Wedge_ACTmin & DIVS & S.Wedge_PAS_DX & DIVS _
                  & S.Wedge_PASmax & DIVS & S.Wedge_PASmin & vbCrLf
        End If
        If MyVER >= 8.164 Then
            e = e & S.UseDifferentCenterWaterEL & vbCrLf
        End If
        ' Single-line form: the whole block is the one statement after Then.
        If MyVER >= 8.175 Then e = e & S.OptionStoreIntermediateSlopes & vbCrLf

        If MyVER >= 8.187 Then
            e = e & S.IncludeWallFrictionForClays & vbCrLf
        End If
        If MyVER >= 8.19 Then
            e = e & S.SlopeCharacterize & DIVS & S.FSslopeMinSuggested & vbCrLf
        End If
        If MyVER >= 9.05 Then
            e = e & S.Use_UserTiebackSTRFS & DIVS & S.FS_TiebackSTR & vbCrLf
        End If
        If MyVER >= 9.052 Then
            e = e & S.Calculate_AxialGEO & DIVS & S.UseSimpleSpanMoments & vbCrLf
        End If
        ' Nothing is written for SlopeSur. The routine only makes sure S leaves with a
        ' SlidingSurface instance.
        If S.SlopeSur Is Nothing Then S.SlopeSur = New MOD_SlopeStabl.SlidingSurface
    End Sub
End Module
