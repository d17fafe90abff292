' Turns lines of "Keyword value" text into stage data for a retaining wall. WINPARA_SetStage sends
' each line through WINPARA_RET_stepPARAM, which splits off the value and maps the source keyword
' to an internal key. SetStage then uses that key to build flat ground lines on either side of the
' wall, or a cut level, scaled by a length factor. WINPARA_CONV returns unit multipliers chosen by
' unit system, quantity type and source unit index. WINPARA_StandardStageAssumptions fills a Stage
' with fixed default options. WINPARA_Solver_ToDS passes lines one by one to
' WINPARA_RET_solverPARAM.
Option Strict Off
Option Explicit On

Imports System.Math
Imports DEEPEX.Utilities
Imports NORNETO.ModMain
Imports NORNETO.MOD_DesignSections

Partial Module MOD_ImportParatie

    ''' <summary>
    ''' AO is read late-bound through getUpperbound(0) and indexing, so any array whose elements'
    ''' ToString gives one keyword line will work. Z_L and Z_exc apply only when IsLeftWall is True,
    ''' and Z_R and Z_Rexc only when it is False. DR_Side decides where each level goes: with -1 the
    ''' field level goes to SurfaceL and the excavation level to SurfaceR, and with 1 the reverse;
    ''' any other value places nothing. The first exception ends the whole loop quietly.
    ''' </summary>
    Public Sub WINPARA_SetStage(ByRef AO As Object, ByRef ST As Stage, ByRef DR_Side As Integer, ByRef Xw As Double, ByRef Tw As Double, ByVal XL As Double, ByVal XR As Double, ByVal IsLeftWall As Boolean, ByVal ConvL As Double, ByRef MyU As Integer)
        Dim ui As Integer
        Dim ub As Integer
        Dim tempIN As String
        Dim stepCMD As String
        Dim stepRET As String
        stepCMD = " "
        Try
            ub = AO.getUpperbound(0)
            For ui = 0 To ub
                ' The trailing vbCrLf is needed because WINPARA_RET_stepPARAM falls back to the
                ' line break to end the value when no second space follows it.
                tempIN = AO(ui).ToString & vbCrLf
                ' Resetting to a blank means a line the parser cannot read or does not know
                ' matches no Case, instead of repeating the previous line's key.
                stepCMD = " "
                stepRET = WINPARA_RET_stepPARAM(tempIN, stepCMD)
                Select Case stepCMD
                    ' Index lines are recognized but deliberately change nothing.
                    Case "ID"
                    Case "Name"
                        ST.Name = stepRET
                    Case "Z_L"
                        If IsLeftWall = True Then
                            ' Resizing both arrays to upper bound 1 gives each surface exactly two
                            ' points and keeps points already set, so one side set by an earlier
                            ' line survives when this line sets the other side.
                            ReDim Preserve ST.SurfaceL(1)
                            ReDim Preserve ST.SurfaceR(1)
                            Dim ugX As Double
                            ' CDbl throws on text that is not numeric, including the "~" that the
                            ' parser returns on failure; control then jumps to the Catch and every
                            ' remaining line is skipped.
                            ugX = CDbl(stepRET)
                            ugX *= ConvL
                            Select Case DR_Side

                                Case -1
                                    ' Worked example for the left surface: with Xw=10, XL=20, a
                                    ' value of 5 and ConvL=0.3048, ugX is 1.524 and SurfaceL runs
                                    ' flat from (-10, 1.524) to (10, 1.524).
                                    ST.SurfaceL(0).X = Xw - XL
                                    ST.SurfaceL(0).Y = ugX
                                    ST.SurfaceL(1).X = Xw
                                    ST.SurfaceL(1).Y = ugX
                                Case 1
                                    ' The right surface starts at the wall's back face Xw+Tw, but
                                    ' its end Xw+XR is measured from Xw: for Xw=10, Tw=0.5 and
                                    ' XR=30 it runs from x=10.5 to x=40.
                                    ST.SurfaceR(0).X = Xw + Tw
                                    ST.SurfaceR(0).Y = ugX
                                    ST.SurfaceR(1).X = Xw + XR
                                    ST.SurfaceR(1).Y = ugX

                            End Select
                        End If
                    ' This is the mirror of Z_L: for the same DR_Side, the excavation level lands
                    ' on the opposite surface from the field level.
                    Case "Z_exc"
                        If IsLeftWall = True Then
                            ReDim Preserve ST.SurfaceL(1)
                            ReDim Preserve ST.SurfaceR(1)
                            Dim ugX As Double
                            ugX = CDbl(stepRET)
                            ugX *= ConvL
                            Select Case DR_Side
                                Case -1
                                    ST.SurfaceR(0).X = Xw + Tw
                                    ST.SurfaceR(0).Y = ugX
                                    ST.SurfaceR(1).X = Xw + XR
                                    ST.SurfaceR(1).Y = ugX
                                Case 1
                                    ST.SurfaceL(0).X = Xw - XL
                                    ST.SurfaceL(0).Y = ugX
                                    ST.SurfaceL(1).X = Xw
                                    ST.SurfaceL(1).Y = ugX
                            End Select

                        End If
                    ' The placement is the same as Z_L, but it is applied when the imported wall
                    ' is not the left one.
                    Case "Z_R"
                        If IsLeftWall = False Then
                            ReDim Preserve ST.SurfaceL(1)
                            ReDim Preserve ST.SurfaceR(1)
                            Dim ugX As Double
                            ugX = CDbl(stepRET)
                            ugX *= ConvL
                            Select Case DR_Side

                                Case -1
                                    ST.SurfaceL(0).X = Xw - XL
                                    ST.SurfaceL(0).Y = ugX
                                    ST.SurfaceL(1).X = Xw
                                    ST.SurfaceL(1).Y = ugX
                                Case 1
                                    ST.SurfaceR(0).X = Xw + Tw
                                    ST.SurfaceR(0).Y = ugX
                                    ST.SurfaceR(1).X = Xw + XR
                                    ST.SurfaceR(1).Y = ugX
                            End Select

                        End If
                    Case "Z_Rexc"
                        ' Unlike the other surface cases, the resize and the conversion run before
                        ' the wall-side test, so on a left wall this line still forces two-point
                        ' arrays, and a non-numeric value still ends the loop.
                        ReDim Preserve ST.SurfaceL(1)
                        ReDim Preserve ST.SurfaceR(1)
                        Dim ugX As Double
                        ugX = CDbl(stepRET)
                        ugX *= ConvL
                        If IsLeftWall = False Then
                            Select Case DR_Side

                                Case -1
                                    ST.SurfaceR(0).X = Xw + Tw
                                    ST.SurfaceR(0).Y = ugX
                                    ST.SurfaceR(1).X = Xw + XR
                                    ST.SurfaceR(1).Y = ugX
                                Case 1
                                    ST.SurfaceL(0).X = Xw - XL
                                    ST.SurfaceL(0).Y = ugX
                                    ST.SurfaceL(1).X = Xw
                                    ST.SurfaceL(1).Y = ugX
                            End Select
                        End If
                    Case "ZCut"
                        Dim ugX As Double
                        ugX = CDbl(stepRET)
                        ugX *= ConvL
                        ' The cut level ignores the wall side and DR_Side, and it sets Use_Zcut so
                        ' the stored level is flagged for use.
                        ST.Zcut = (ugX)
                        ST.Use_Zcut = True
                End Select
            Next ui
        Catch Exx As Exception
        End Try

    End Sub
    ''' <summary>
    ''' The keyword is the text before the first space, and the value runs up to the next space or
    ''' else to the CRLF. Example: for "LeftZField 5.0" plus CRLF, the first space is at 10, no
    ''' later space exists, the CRLF is at 14, the value is Substring(11,3)="5.0" and INP becomes
    ''' "Z_L". A line with no space or no terminator makes Substring throw; the result is then "~"
    ''' and INP is left as the caller set it, as it is for unknown keywords.
    ''' </summary>
    Public Function WINPARA_RET_stepPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim stepVALUE As String = "~"
        Dim ui As Integer
        Try

            ui = tempIN.IndexOf(" ")
            Dim stepCMD As String
            stepCMD = tempIN.Substring(0, ui)
            ui += 1
            Dim i2 As Integer
            i2 = tempIN.IndexOf(" ", ui)

            If i2 = -1 Then
                i2 = tempIN.IndexOf(vbCrLf, ui)
            End If
            ' Only the first token is kept, so "ZCut 3.5 m" yields "3.5".
            stepVALUE = tempIN.Substring(ui, i2 - ui)
            Select Case stepCMD

                Case "IdxLC"
                    INP = "ID"
                Case "LeftZField"
                    INP = "Z_L"
                Case "LeftZEscav"
                    INP = "Z_exc"
                Case "RightZEscav"
                    INP = "Z_Rexc"
                Case "RightZField"
                    INP = "Z_R"
                Case "Note"
                    INP = "Name"
                    ' Note values are taken between the first two double quotes so names can
                    ' contain spaces. If the quotes are missing, Substring throws after INP is
                    ' already "Name", and the first space-delimited token becomes the name.
                    ui = tempIN.IndexOf(Chr(34))
                    ui += 1
                    i2 = tempIN.IndexOf(Chr(34), ui)
                    stepVALUE = tempIN.Substring(ui, i2 - ui)
                Case "ZCut"
                    INP = "ZCut"
            End Select
        Catch Exx As Exception

        End Try
        Return stepVALUE
    End Function
    ''' <summary>
    ''' The multiplier is selected by MyU (1 or 2), by TYPE (F, L, DX or GF, matched regardless of
    ''' case, since ToUpper does not change the caller's string) and by the source unit index Ucur.
    ''' Any combination not listed returns 1.0. Example: MyU=2, TYPE "l", Ucur=3 gives 0.0254.
    ''' </summary>
    Public Function WINPARA_CONV(ByRef TYPE As String, ByRef Ucur As Integer, ByRef MyU As Integer) As Double
        Dim cFACTOR As Double = 1.0
        Select Case MyU
            Case 1
                Select Case TYPE.ToUpper
                    Case "F"
                        ' WINPARA_UNIT_FORCE


                        Select Case Ucur
                            Case 0
                                cFACTOR = 0.002205 ' Lb to Dt
                            Case 1
                                cFACTOR = 2.205
                            Case 2
                                cFACTOR = 0.000225
                            Case 3
                                cFACTOR = 0.225
                            Case 4
                                cFACTOR = 0.001
                            Case 5
                                cFACTOR = 1
                        End Select
                    ' Each factor here equals the matching MyU=2 length factor divided by 0.3048;
                    ' for example, Ucur 1 gives 0.001/0.3048 = 1/304.8, and Ucur 4 gives
                    ' 0.3048/0.3048 = 1.
                    Case "L"
                        Select Case Ucur
                            Case 0
                                cFACTOR = 1.0 / 0.3048 'm to Ft
                            Case 1
                                cFACTOR = 1.0 / 304.8
                            Case 2
                                cFACTOR = 1.0 / 30.48
                            Case 3
                                cFACTOR = 1.0 / 12.0
                            Case 4
                                cFACTOR = 1.0
                        End Select
                    ' These factors are about 0.3937 times the MyU=2 DX factors: 100×0.3937=39.37,
                    ' 2.54×0.3937≈1 and 30.48×0.3937≈12.
                    Case "DX"
                        Select Case Ucur
                            Case 0
                                cFACTOR = 39.37 ' m to In
                            Case 1
                                cFACTOR = 0.3937 * 0.1
                            Case 2
                                cFACTOR = 0.3937
                            Case 3
                                cFACTOR = 1
                            Case 4
                                cFACTOR = 12
                        End Select
                    Case "GF"

                        Select Case Ucur
                            Case 0
                                cFACTOR = 2.205
                            Case 1
                                cFACTOR = 1000.0 * 2.205
                            Case 2
                                cFACTOR = 0.225
                            Case 3
                                cFACTOR = 0.225
                            Case 4
                                cFACTOR = 1
                            Case 5 ' MT/m3
                                cFACTOR = 1000.0
                        End Select
                End Select
            Case 2
                Select Case TYPE.ToUpper
                    Case "F" ' kNm
                        Select Case Ucur
                            Case 0
                                cFACTOR = 0.00980665
                            Case 1
                                cFACTOR = 1000.0 * 0.00980665
                            Case 2
                                cFACTOR = 0.001
                            Case 3
                                cFACTOR = 1.0
                            Case 4

                                cFACTOR = 0.00445 ' pound meter

                            Case 5 ' kTon
                                cFACTOR = 4.45
                            ' In unit system 2, indexes of 100 or more give 1.0 for every type; in
                            ' system 1 such indexes fall through to the default, which is also
                            ' 1.0.
                            Case Is >= 100
                                cFACTOR = 1.0 ' mult by 1 ft kft
                        End Select
                    Case "L"
                        Select Case Ucur
                            Case 0
                                cFACTOR = 1.0
                            Case 1
                                cFACTOR = 0.001
                            Case 2
                                cFACTOR = 0.01
                            Case 3
                                cFACTOR = 0.0254
                            Case 4

                                cFACTOR = 0.3048

                            Case Is >= 100
                                cFACTOR = 1.0 ' mult by 1 ft kft
                        End Select


                    Case "DX"
                        Select Case Ucur
                            Case 0
                                cFACTOR = 100
                            Case 1
                                cFACTOR = 0.1
                            Case 2
                                cFACTOR = 1
                            Case 3
                                cFACTOR = 2.54
                            Case 4

                                cFACTOR = 30.48

                            Case Is >= 100
                                cFACTOR = 1.0 ' mult by 1 ft kft
                        End Select
                    Case "GF"

                        Select Case Ucur
                            Case 0
                                cFACTOR = 0.00980665
                            Case 1
                                cFACTOR = 1000.0 * 0.00980665
                            Case 2
                                cFACTOR = 0.001
                            Case 3
                                cFACTOR = 1.0
                            Case 4
                                cFACTOR = 0.00445 ' pound meter
                            Case 5
                                cFACTOR = 4.45
                            Case Is >= 100
                                cFACTOR = 1.0 ' mult by 1 ft kft
                        End Select
                End Select

        End Select

        Return cFACTOR
    End Function
    ''' <summary>
    ''' Only the listed fields are overwritten, whatever they held before; all other Stage fields
    ''' keep their current values.
    ''' </summary>
    Public Sub WINPARA_StandardStageAssumptions(ByRef ST As Stage)
        ' Default values
        ST.AnalyzeSlopeStability = False
        ST.Calculate_BasalFS = True
        ST.Clough_Calculate = True
        ST.Clough_Factors = True
        ST.Clough_IsCalculated = False
        ST.Drive_Custom = False
        ST.Drive_FHWA = False
        ST.Drive_ForceKaBelowSubgrade = False
        ST.Drive_Ka = True
        ST.Drive_Ka_Htri = 25.0
        ST.Drive_Ka_HtriBot = 25.0
        ST.Drive_Ka_Mult = 1.0
        ST.Drive_KaTrapezoid = False
        ST.Drive_Ko = False
        ST.Drive_Peck = False
        ST.Drive_TwoStep_Rect = False
        ST.Drive_TwoStep_RM1 = 0.024
        ST.Drive_TwoStep_RM2 = 0.012
        ST.Drive_Zero_BelowSubgrade = False
        ST.EQ_ax = 0.0
        ST.EQ_ay = 0.0
        ST.EQ_B = 0.0
        ST.EQ_Hexc = True
        ST.EQ_Method = 0
        ST.EQ_Use = False
        ST.FixedEarth = False
        ST.FreeEarth = True
        ST.FS_STR_Wall = 1.0
        ST.HasFailed = False
        ST.IsCalculated = True
        ST.mClay = 0.3
        ST.Multi_Fixed = True
        ST.Multi_DistributeF = False
        ST.Mutli_PreviousDx = False
        ST.Resist_Ko = False
        ST.Resist_Ko_Custom = False
        ST.Resist_Ko_M = 0.0
        ST.Resist_KpDIV = 1.5
        ST.Resist_Kp = True
        ST.Resist_UseCaquot = False
        ST.SETTL_Calc = True
        ST.SETTL_Calculated = False
        ST.SETTL_Spring_Clough = False
        ST.SETTL_SupportsArePermanent = False
        ST.SoilCode_Use = False
        ST.SpringIsCalculated = False
        ST.STRIP_BETA = 45
        ST.STRIP_UseParatie = True
        ST.UndrainedAnalysis = 2
        ST.UseAutoSchedule = False
        ST.UseConventional = True
        ST.UseMultipleCodes = False
        ST.UseSprings = True
        ST.UseWallAxial = False
        ST.UseWallFRA = False
        ST.UseWallFRP = False
        ST.UseWallFS = True
        ST.UseCost = False
        ST.UseFE = False
        ST.Use_FS_Embed = True
        ST.Use_FS_PAS = True
        ST.Use_FS_ROT = True
        ' The code-inclusion arrays end up with exactly one element, set to False.
        ReDim Preserve ST.Mult_Codes(0)
        ReDim Preserve ST.Mult_CodesIsIncluded(0)
        ST.Mult_Codes(0) = False
        ST.Mult_CodesIsIncluded(0) = False
        ST.Stage_Duration = 30
        ' Start and end are both today's date with the time dropped; the 30-day Stage_Duration is
        ' set on its own, so no date is derived from it here.
        ST.Stage_StartDate = Date.Today.Date
        ST.Stage_EndDate = Date.Today.Date
        ST.Stage_Overlap = 0.0
        ' ReDim without Preserve replaces each pressure array with two zeroed elements, discarding
        ' any earlier profile.
        ReDim ST.DR_PRESS.P(1)
        ReDim ST.DR_PRESS.Y(1)
        ReDim ST.UPRESSL.P(1)
        ReDim ST.UPRESSL.Y(1)
        ReDim ST.UPRESSR.P(1)
        ReDim ST.UPRESSR.Y(1)

        ST.mElasticLoads = 1.0
        ST.SETTL_DsF = 1.35
        ST.SETTL_DcminF = 0.35
        ST.SETTL_nD = 20
        ST.SETTL_iFP = 4.5
    End Sub
    ''' <summary>
    ''' The lines are first joined into a single CRLF-separated string, and then each line is passed
    ''' on its own to WINPARA_RET_solverPARAM; the returned value and key live only for that
    ''' iteration.
    ''' </summary>
    Public Sub WINPARA_Solver_ToDS(ByRef AO As Object, ByRef DS As DesignSection, ByVal MyUnitSystem As Integer)
        Dim ui As Integer
        Dim ub As Integer
        Dim tempIN As String
        Dim stepCMD As String = " "
        Dim stepRET As String
        Dim OFFSET_X As Double = 0.0
        Dim OFFSET_Y As Double = 0.0
        Dim OFFSET_G As Double = 0.0
        Dim CHKXSCALE As Double = 1.0
        Dim CHKYSCALE As Double = 1.0
        Dim BDIST As Double = 0.0
        Dim BELEV As Double = 0.0
        Dim OFX As Double = 1.0
        Dim OFGE As Double = 1.0
        Dim OFWLF As Double = 1.0
        Dim OLWA As Double = 1.0
        Dim v_ispacing As Boolean = False
        Dim v_iConnect As Boolean = False
        Try
            ' Any exception, including one thrown for a missing getUpperbound, ends processing
            ' with no report.
            ub = AO.getUpperbound(0)
            tempIN = ""
            For ui = 0 To ub
                tempIN = tempIN & AO(ui).ToString & vbCrLf
            Next ui
            For ui = 0 To ub
                stepCMD = " "
                ' As in WINPARA_SetStage, the key is reset to a blank and a CRLF is appended
                ' before each call to the parser.
                tempIN = AO(ui).ToString & vbCrLf
                stepRET = WINPARA_RET_solverPARAM(tempIN, stepCMD)
            Next ui
        Catch Exx As Exception
        End Try

    End Sub
End Module
